' Lays out the Bass diffusion template worksheet from anchor cell B2 in three stacked blocks. The
' first is a Bass Parameters block of labelled input cells with defaults and explanations. Below
' it is a Forecasting Scenario grid with one column per scenario, followed by a past-data or
' price/advertising area drawn by FormatPastData. _iRow is a running row offset from _rngTmpl that
' advances as each row is written, while _iCol stays 0, so every position is relative to the
' anchor. The addresses of the parameter inputs and the scenario grid are saved in BASSPref as
' sheet-qualified strings, and Trace lines timestamp each stage.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core


Partial Public Class BassAnalysis

#Region "Template Related Functions"

    ''' <summary>
    ''' Formats the template for the Bass Diffusion analysis raw data:
    ''' the Bass Parameters area and the Forecasting Scenario area.
    ''' Finally it formats the past period data area, or the price and
    ''' advertising data area, depending on what is available.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FormatTemplate()
        Dim d As Object
        Dim iScenario As Integer
        Dim iOffsetRows As Integer
        Dim ts() As String
        ' Both offsets are relative to _rngTmpl, so offset (0,0) is B2 itself and the block
        ' heading is written there.
        _iRow = 0 'we dont use zero 
        _iCol = 0

        ' Each trace line is flushed immediately so the timestamps show how long each formatting
        ' stage of the COM calls takes, even if a later step fails.
        Trace.WriteLine("    Starting to write actual template" & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        ' Moving this anchor shifts the whole layout, but the scenario formula "=$C$3" written
        ' later is absolute. It relies on the anchor staying at B2, so that Total Market Potential
        ' at offset (1,1) lands in C3.
        _rngTmpl = _wksBASSTmpl.Range("B2")

        Trace.WriteLine("       Creating Bass Parameters " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        SetCell(_rngTmpl.Offset(_iRow, _iCol), "Bass Parameters", 14, True, True, 41, False, False, _
            Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter, "General")

        Trace.WriteLine("       formatting Row headings " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        ' iOffsetRows must equal the number of parameter rows written below. With the Bass model
        ' there are six rows, adding price elasticity and the advertising and price coefficients.
        ' Without it there are three.
        If _bBassModelAvailable Then
            iOffsetRows = 6
        Else
            iOffsetRows = 3 '3 for MP, MPIncrement, MGR.  
        End If

        ' This is the label column only, for example B3:B8 with the model or B3:B5 without it, so
        ' only the labels get the grey fill.
        d = _wksBASSTmpl.Range(_rngTmpl.Offset(_iRow + 1, _iCol), _rngTmpl.Offset(_iRow + iOffsetRows, _iCol))

        d.Interior.ColorIndex = 15 'has to be before Pattern

        ' The range is widened to include the value column (B3:C8 or B3:C5), so the solid pattern,
        ' outer border and row separators span both labels and inputs.
        d = _wksBASSTmpl.Range(_rngTmpl.Offset(_iRow + 1, _iCol), _rngTmpl.Offset(_iRow + iOffsetRows, _iCol + 1))

        Trace.WriteLine("       formatting Row headings for " & d.Address.ToString & " " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        With d
            .Interior.Pattern = Excel.XlPattern.xlPatternSolid

            .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)

            ' A range with more than one cell has inside edges. Here the range always has two
            ' columns, so the inside horizontal lines between parameter rows are always drawn.
            If .Columns.Count > 1 Or .Rows.Count > 1 Then
                With .Borders(Excel.XlBordersIndex.xlInsideHorizontal)
                    .LineStyle = Excel.XlLineStyle.xlContinuous
                    .Weight = Excel.XlBorderWeight.xlThin
                    .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
                End With
            End If
        End With

        Trace.WriteLine("       formated Row headings for " & d.Address.ToString & " " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        'no changed range, format only once
        _wksBASSTmpl.Columns(_rngTmpl.Offset(_iRow, _iCol).Column).ColumnWidth = 20.71

        ' Column C holds the parameter values and, further down, the first scenario column, so its
        ' width is shared by both blocks.
        _wksBASSTmpl.Columns(_rngTmpl.Offset(_iRow, _iCol + 1).Column).ColumnWidth = 12.14

        _wksBASSTmpl.Columns(_rngTmpl.Offset(_iRow, _iCol + 1).Column).ColumnWidth = 12.14

        ' A medium dashed border around the value cells (C3:C8 or C3:C5) sets the editable inputs
        ' apart from the shaded labels.
        _wksBASSTmpl.Range(_rngTmpl.Offset(_iRow + 1, _iCol + 1), _rngTmpl.Offset(_iRow + iOffsetRows, _iCol + 1)).BorderAround(Excel.XlLineStyle.xlDash, Excel.XlBorderWeight.xlMedium)

        ' The saved string joins a quote prefix, the sheet name and the absolute address of the
        ' value cells, for example $C$3:$C$8. This lets other code find the parameter inputs
        ' without knowing the layout.
        BASSPref.BASSParametersRange = "''" & _wksBASSTmpl.Name & "'!" & _
            _wksBASSTmpl.Range(_rngTmpl.Offset(_iRow + 1, _iCol + 1), _rngTmpl.Offset(_iRow + iOffsetRows, _iCol + 1)).Address

        Trace.WriteLine("       adding row heading text and its default values  " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        ' The row offset is advanced before each row is written. After the three base rows _iRow
        ' is 3, and after the model rows it is 6, matching iOffsetRows.
        _iRow = _iRow + 1 ' skip 1 
        SetCell(_rngTmpl.Offset(_iRow, _iCol), "Total Market Potential", 10, True, False, 0, False, True, _
            Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter, "General")

        ' Default values are passed as strings. Market potential starts at 1 and prior penetration
        ' at 0, so a fresh template begins with nobody adopted.
        SetCell(_rngTmpl.Offset(_iRow, _iCol + 1), "1", 10, False, False, 0, False, False, _
            Excel.XlHAlign.xlHAlignCenter, Excel.XlHAlign.xlHAlignCenter, "General")

        SetCell(_rngTmpl.Offset(_iRow, _iCol + 2), "Total number of potential adopters before period 1.", 10, True, False, 48, False, False, _
            Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter, "General")

        _iRow = _iRow + 1 'skip 1
        SetCell(_rngTmpl.Offset(_iRow, _iCol), "Market Penetration Before Period 1", 10, True, False, 0, False, True, _
            Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter, "General")

        SetCell(_rngTmpl.Offset(_iRow, _iCol + 1), "0", 10, False, False, 0, False, False, _
            Excel.XlHAlign.xlHAlignCenter, Excel.XlHAlign.xlHAlignCenter, "General")

        SetCell(_rngTmpl.Offset(_iRow, _iCol + 2), "Total number of actual adopters before period 1.", 10, True, False, 48, False, False, _
            Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter, "General")

        _iRow = _iRow + 1 'skip 1
        SetCell(_rngTmpl.Offset(_iRow, _iCol), "Market Growth Rate", 10, True, False, 0, False, True, _
                    Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter, "General")

        ' With number format "0.0%", the default "0.0" displays as 0.0%, so the growth rate is
        ' entered as a fraction, where 0.05 reads as 5.0%.
        SetCell(_rngTmpl.Offset(_iRow, _iCol + 1), "0.0", 10, False, False, 0, False, False, _
            Excel.XlHAlign.xlHAlignCenter, Excel.XlHAlign.xlHAlignCenter, "0.0%")

        SetCell(_rngTmpl.Offset(_iRow, _iCol + 2), "Growth rate of the market potential.", 10, True, False, 48, False, False, _
                         Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter, "General")

        If _bBassModelAvailable Then

            _iRow = _iRow + 1 'skip 1 
            SetCell(_rngTmpl.Offset(_iRow, _iCol), "Market Price Elasticity", 10, True, False, 0, False, True, _
                        Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter, "General")

            SetCell(_rngTmpl.Offset(_iRow, _iCol + 1), "0.0", 10, False, False, 0, False, False, _
                Excel.XlHAlign.xlHAlignCenter, Excel.XlHAlign.xlHAlignCenter, "0.0%")

            SetCell(_rngTmpl.Offset(_iRow, _iCol + 2), "Percentage increase of market potential with a 1% decrease in price.", 10, True, False, 48, False, False, _
                         Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter, "General")

            _iRow = _iRow + 1
            SetCell(_rngTmpl.Offset(_iRow, _iCol), "Advertising Coefficient", 10, True, False, 0, False, True, _
                        Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter, "General")

            ' The coefficient comes from a field and is shown with two decimals as a percentage. A
            ' value of 0.05 would display as 5.00%.
            SetCell(_rngTmpl.Offset(_iRow, _iCol + 1), _dAdvertisingCoefficient.ToString, 10, False, False, 0, False, False, _
                            Excel.XlHAlign.xlHAlignCenter, Excel.XlHAlign.xlHAlignCenter, "0.00%")

            SetCell(_rngTmpl.Offset(_iRow, _iCol + 2), "Percentage increase in speed of market penetration with a 1% increase in advertising.", 10, True, False, 48, False, False, _
                         Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter, "General")

            _iRow = _iRow + 1
            SetCell(_rngTmpl.Offset(_iRow, _iCol), "Price Coefficient", 10, True, False, 0, False, True, _
                        Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter, "General")

            SetCell(_rngTmpl.Offset(_iRow, _iCol + 1), _dPriceCoefficient.ToString, 10, False, False, 0, False, False, _
                        Excel.XlHAlign.xlHAlignCenter, Excel.XlHAlign.xlHAlignCenter, "0.00%")

            SetCell(_rngTmpl.Offset(_iRow, _iCol + 2), "Percentage increase in speed of market penetration with a 1% decrease in price.", 10, True, False, 48, False, False, _
                        Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter, "General")

        End If

        Trace.WriteLine("       Created Bass Parameters " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        '================================================================

        '
        ' ---- formatting Forcasting Scenario Area
        '

        Trace.WriteLine("       Creating Forecasting Scenario " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        ' Adding 3 leaves two blank rows between the blocks. With the model _iRow goes from 6 to
        ' 9, putting the heading in B11; without the model it goes from 3 to 6, putting it in B8.
        _iRow = _iRow + 3
        SetCell(_rngTmpl.Offset(_iRow, _iCol), "Forecasting Scenario", 14, True, True, 41, False, False, _
                        Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter, "General")

        _iRow = _iRow + 1 'skip 1
        ' The description sits on its own row directly under the heading, and the scenario grid
        ' starts on the next row.
        SetCell(_rngTmpl.Offset(_iRow, _iCol), "Scenario labels, total market potentials, and parameters p and q, used for different forecasting scenarios.", 10, True, False, 48, False, False, _
            Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter, "General")

        _iRow = _iRow + 1 'skip 1

        ' This is the four-row label column for the scenario grid, in the order Scenario, Total
        ' Market Potential, Parameter p and Parameter q. The SetCell calls below must follow that
        ' order.
        d = _wksBASSTmpl.Range(_rngTmpl.Offset(_iRow, _iCol), _rngTmpl.Offset(_iRow + 3, _iCol))

        Trace.WriteLine("       formatting Row headings for " & d.Address.ToString & " " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        With d
            .Interior.ColorIndex = 15 'has to be before Pattern

            .Interior.Pattern = Excel.XlPattern.xlPatternSolid

            .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)

            If .Columns.Count > 1 Or .Rows.Count > 1 Then
                With .Borders(Excel.XlBordersIndex.xlInsideHorizontal)
                    .LineStyle = Excel.XlLineStyle.xlContinuous
                    .Weight = Excel.XlBorderWeight.xlThin
                    .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
                End With
            End If
        End With

        Trace.WriteLine("       formated Row headings for " & d.Address.ToString & " " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        ' Scenario row headings

        SetCell(_rngTmpl.Offset(_iRow, _iCol), "Scenario", 10, True, False, 0, False, True, _
                                Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter, "General")

        SetCell(_rngTmpl.Offset(_iRow + 1, _iCol), "Total Market Potential", 10, True, False, 0, False, True, _
             Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter, "General")

        SetCell(_rngTmpl.Offset(_iRow + 2, _iCol), "Parameter p", 10, True, False, 0, False, True, _
            Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter, "General")

        SetCell(_rngTmpl.Offset(_iRow + 3, _iCol), "Parameter q", 10, True, False, 0, False, True, _
             Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter, "General")

        ' 
        ' Scenario columns, formatting ColumnWidth       
        '

        d = _wksBASSTmpl.Range(_rngTmpl.Offset(_iRow, _iCol + 1), _rngTmpl.Offset(_iRow, _iCol + _iForecastScenarios))

        ' These settings apply to whole worksheet columns, so scenario names wrap within width
        ' 12.14. With three scenarios, columns C to E are affected.
        d.Columns.WrapText = True
        d.Columns.ColumnWidth = 12.14

        ' The header row of the scenario columns is given empty, centred content and then a grey
        ' fill to match the label column beside it.
        SetCell(d, "", 10, False, False, 0, False, False, _
            Excel.XlHAlign.xlHAlignCenter, Excel.XlHAlign.xlHAlignCenter, "General")

        d.Interior.ColorIndex = 15

        ' d now covers the full grid of four rows by _iForecastScenarios columns, which includes
        ' the header row. This is the range stored below and bordered next.
        d = _wksBASSTmpl.Range(_rngTmpl.Offset(_iRow, _iCol + 1), _rngTmpl.Offset(_iRow + 3, _iCol + _iForecastScenarios))
        SetCell(d, "", 10, False, False, 0, False, True, _
            Excel.XlHAlign.xlHAlignCenter, Excel.XlHAlign.xlHAlignCenter, "General")

        BASSPref.ForecastingScenarioCellRange = "''" & _wksBASSTmpl.Name & "'!" & _
            _wksBASSTmpl.Range(_rngTmpl.Offset(_iRow, _iCol + 1), _rngTmpl.Offset(_iRow + 3, _iCol + _iForecastScenarios)).Address

        '
        ' ---- formatting Forcasting Scenario Data
        '

        Trace.WriteLine("       formatting Data Area for " & d.Address.ToString & " " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        ' Inside vertical lines are added only when there is more than one scenario column, and
        ' inside horizontal lines only when the grid has more than one row. A single cell has no
        ' inside edges.
        d.BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)

        If d.Columns.Count > 1 Then
            With d.Borders(Excel.XlBordersIndex.xlInsideVertical)
                .LineStyle = Excel.XlLineStyle.xlContinuous
                .Weight = Excel.XlBorderWeight.xlThin
                .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
            End With
        End If

        If d.Rows.Count > 1 Then
            With d.Borders(Excel.XlBordersIndex.xlInsideHorizontal)
                .LineStyle = Excel.XlLineStyle.xlContinuous
                .Weight = Excel.XlBorderWeight.xlThin
                .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
            End With
        End If

        ' Total Market Potential of each scenario refers to the Bass Parameters value
        Me.SetCell(_wksBASSTmpl.Range(_rngTmpl.Offset(_iRow + 1, _iCol + 1), _rngTmpl.Offset(_iRow + 1, _iCol + _iForecastScenarios)), "=$C$3", 10, False, False, 0, True, False, _
            Excel.XlHAlign.xlHAlignCenter, Excel.XlHAlign.xlHAlignCenter, "General")

        ' Each scenario column, header through q, gets its own medium dashed border. Every
        ' scenario therefore reads as one editable unit, just as the parameter inputs do.
        For iScenario = 1 To _iForecastScenarios
            _wksBASSTmpl.Range(_rngTmpl.Offset(_iRow, _iCol + iScenario), _rngTmpl.Offset(_iRow + 3, _iCol + iScenario)).BorderAround(Excel.XlLineStyle.xlDash, Excel.XlBorderWeight.xlMedium)
        Next

        Trace.WriteLine("       formated Data Area for " & d.Address.ToString & " " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        Trace.WriteLine("       Created Forecasting Scenario " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        ' The choice of area depends on both availability flags. When neither the Bass model nor
        ' past periods are available, no branch runs and the template ends after the scenario
        ' grid.
        If _bBassModelAvailable And _bPastPeriodsAvailable Then

            ' ts carries the description lines passed to FormatPastData. This combined case and
            ' the price-and-advertising case each pass two lines.
            ReDim ts(0 To 1)
            ts(0) = "Adoptions per period, and cumulative adoptions, observations vs. model."

            ts(1) = "By default, relative price and relative advertising are set to 1.0 in the first period"

            FormatPastData("Past Data, Price and Advertising Data", ts)

        ElseIf _bBassModelAvailable And Not _bPastPeriodsAvailable Then

            ReDim ts(0 To 1)

            ts(0) = "Price and advertising levels per period."

            ts(1) = "By default, relative price and relative advertising are set to 1.0 in the first period."

            FormatPastData("Price and Advertising Data", ts)

        ElseIf Not _bBassModelAvailable And _bPastPeriodsAvailable Then

            ' With no Bass model there is no price or advertising data, so one description line is
            ' enough.
            ReDim ts(0 To 0)
            ts(0) = "Adoptions per period"

            FormatPastData("Past Data", ts)

        End If
    End Sub

#End Region

End Class
