' Writes a Bass-model sensitivity table onto the analysis worksheet. For each forecast column it
' also records sheet-qualified R1C1 references to the column's heading, the period labels and its
' forecast cells. The method first counts the scenario columns from the three deltas, then lays
' out titles, a shaded row-heading column and a column-heading row. It then fills each column with
' its market potential, p, q and the values returned by ForecastedValues. It moves the shared
' cursor _iRow, reads _iCol, _wksAnalysis, _iForecastPeriods, _bVaryParameters and the three
' deltas, rebuilds _ScenarioRngs and appends it to _SensitivityChartRngs. The heading pass and the
' value pass walk the columns in the same order, so index iAdj - 1 names the same _ScenarioRngs
' row in both passes.
Imports Microsoft.Office.Interop
Imports System.Math
Imports ME4XL.GeneralMatrix.GenMatrix
#If MKT_RSRCH_ANLYSIS = 1 Then
Imports MEXLmarketresearch
Imports MEXLdata
Imports PLUSManaged
Imports PLUSmarketresearch
Imports MathNet.Numerics.Statistics
#End If
Partial Public Class BassAnalysis


    ''' <summary>
    ''' Rng is the anchor, and every cell is reached through Rng.Offset relative to _iRow and _iCol,
    ''' so the table lands wherever the shared cursor points. AnalysisFor names the base scenario in
    ''' the titles and its column heading, and the three Actual_ values feed that base column.
    ''' Varied columns come in pairs, plus delta then minus delta, in the fixed order market
    ''' potential, p, q. Each pair appears only when its delta is nonzero and _bVaryParameters is
    ''' set.
    ''' </summary>
    Private Sub FormatSensitivityAnalysis(ByVal Rng As Object, ByVal AnalysisFor As String, _
     ByVal Actual_MarketPotential As Double, ByVal Actual_p As Double, ByVal Actual_q As Double)
        ' i counts the scenario columns: 1 for the base column plus 2 for each nonzero delta, so
        ' it ranges from 1 to 7 and sizes _ScenarioRngs.
        Dim i As Integer = 1
        Dim iAdj As Integer
        ' Holds the per-period forecast for the column being filled, indexed 0 to
        ' _iForecastPeriods, and is replaced by each ForecastedValues call.
        Dim dValues() As Double
        Dim Sen_Rng As Object
        Dim iLoop As Integer
        ' The hi and lo values stay 0 when their delta is zero or variation is off; they are then
        ' never written, because the same conditions guard their columns.
        Dim dNew_MarketPotential_hi As Double
        Dim dNew_MarketPotential_lo As Double
        Dim dNew_p_hi As Double
        Dim dNew_p_lo As Double
        Dim dNew_q_hi As Double
        Dim dNew_q_lo As Double
        ' When _bVaryParameters is False, only the base column is produced, even if deltas are
        ' nonzero.
        If _bVaryParameters Then
            ' A zero delta means that parameter is not varied, so it gets no columns. Market
            ' potential is shifted by the raw delta with no rounding or clamping, unlike p and q
            ' below.
            If Not _dMarketPortential = 0 Then
                dNew_MarketPotential_hi = Actual_MarketPotential + _dMarketPortential
                dNew_MarketPotential_lo = Actual_MarketPotential - _dMarketPortential
                i += 2
            End If
            If Not _dParameterP = 0 Then
                ' p and q are rounded to three decimals and clamped into 0 to 1. Example: Actual_p
                ' 0.03 with delta 0.05 gives hi 0.08 and lo -0.02, which the next-but-one line
                ' raises to 0; Actual_q 0.38 with delta 0.7 gives hi 1.08, lowered to 1.
                dNew_p_hi = Math.Round(Actual_p + _dParameterP, 3)
                ' In this single-line If, the Else branch holds the second test, so a value
                ' becomes 0 when negative, 1 when above 1, and is otherwise left as rounded.
                If dNew_p_hi < 0 Then dNew_p_hi = 0 Else If dNew_p_hi > 1 Then dNew_p_hi = 1
                dNew_p_lo = Math.Round(Actual_p - _dParameterP, 3)
                If dNew_p_lo < 0 Then dNew_p_lo = 0 Else If dNew_p_lo > 1 Then dNew_p_lo = 1
                i += 2
            End If
            If Not _dParameterQ = 0 Then
                dNew_q_hi = Math.Round(Actual_q + _dParameterQ, 3)
                If dNew_q_hi < 0 Then dNew_q_hi = 0 Else If dNew_q_hi > 1 Then dNew_q_hi = 1
                dNew_q_lo = Math.Round(Actual_q - _dParameterQ, 3)
                If dNew_q_lo < 0 Then dNew_q_lo = 0 Else If dNew_q_lo > 1 Then dNew_q_lo = 1
                i += 2
            End If
        End If
        ' There is one row per scenario column, numbered 0 to i - 1. Its three columns hold the
        ' heading cell, the period-label range and the forecast range. Example: with variation on
        ' and deltas for market potential and p but a zero q delta, i is 5 and the rows cover
        ' base, MP hi, MP lo, p hi and p lo.
        ReDim _ScenarioRngs(i - 1, 2)
        Dim sActualMarketPotentialValueAddress As String
        Dim dMktPotentialForecast() As Double
        ' Every stored reference starts with this "='SheetName'!" prefix, so each entry is a
        ' complete sheet-qualified reference; the quotes let sheet names containing spaces
        ' resolve.
        Dim sWksRng As String = "='" & Rng.Worksheet.Name & "'!"

        ' Moves the shared row cursor four rows down. The title goes on the new row and the
        ' subtitle one row lower, and _iRow ends at the column-heading row, where it still stands
        ' when the method returns.
        _iRow += 4

        ' Both title lines embed AnalysisFor, and the cursor advances one row after each one.
        SetCell(Rng.Offset(_iRow, _iCol), "Sensitivity Analysis (" & AnalysisFor & ")", 14, True, False, 41, False, False, _
            Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignGeneral, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "General")
        _iRow += 1
        SetCell(Rng.Offset(_iRow, _iCol), "Cumulated adoptions per period, varying the parameters of the """ & AnalysisFor & """ scenario.", 10, True, False, 48, False, False, _
            Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignGeneral, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "General")
        _iRow += 1
        ' This corner cell is the top of the row-heading column and the left end of the
        ' column-heading row, so both shaded blocks below include it.
        SetCell(Rng.Offset(_iRow, _iCol), "Period / Forecasting Scenarios", 10, True, False, 0, False, True, _
            Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignGeneral, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "General")

        Trace.WriteLine("       formatting Row headings " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        ' The row-heading block spans the heading row, three parameter rows and one row per period
        ' from 0 to _iForecastPeriods, which is _iForecastPeriods + 5 rows; with 10 periods it
        ' covers _iRow to _iRow + 14.
        Sen_Rng = _wksAnalysis.Range(Rng.Offset(_iRow, _iCol), Rng.Offset(_iRow + _iForecastPeriods + 4, _iCol))
        Trace.WriteLine("       formatting Row headings for " & Sen_Rng.Address.ToString() & " " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        With Sen_Rng
            .Interior.ColorIndex = 15
            .Interior.Pattern = Microsoft.Office.Interop.Excel.XlPattern.xlPatternSolid
            .BorderAround(Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous, Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin)
            ' Inside borders only apply to multi-cell ranges, so the check keeps them off a single
            ' cell; this column always has at least five rows.
            If .Columns.Count > 1 Or .Rows.Count > 1 Then
                With .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideHorizontal)
                    .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                    .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
                    .ColorIndex = Microsoft.Office.Interop.Excel.XlColorIndex.xlColorIndexAutomatic
                End With
            End If
        End With
        Trace.WriteLine("       formated Row headings for " & Sen_Rng.Address.ToString() & " " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        Trace.WriteLine("       adding Column headings text " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        ' This R1C1 range is the period-number column (heading column, rows from _iRow + 4), not a
        ' market potential value; every scenario row stores it in column 1 as its period labels.
        ' AddressLocal with xlR1C1 and default arguments gives an absolute reference in the user's
        ' locale notation.
        sActualMarketPotentialValueAddress = _wksAnalysis.Range(Rng.Offset(_iRow + 4, _iCol), Rng.Offset(_iRow + 4 + _iForecastPeriods, _iCol)).AddressLocal(, , Microsoft.Office.Interop.Excel.XlReferenceStyle.xlR1C1)

        ' iAdj is the column offset from _iCol, and iAdj - 1 is the matching row in _ScenarioRngs;
        ' 1 is the base column.
        iAdj = 1

        _wksAnalysis.Columns(Rng.Offset(_iRow, _iCol + iAdj).Column).ColumnWidth = 12.14

        SetCell(Rng.Offset(_iRow, _iCol + iAdj), AnalysisFor, 10, True, False, 0, False, True, _
          Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "General")

        ' Column 0 of each scenario row keeps the heading cell, whose text names that scenario.
        _ScenarioRngs(iAdj - 1, 0) = sWksRng & Rng.Offset(_iRow, _iCol + iAdj).AddressLocal(, , Microsoft.Office.Interop.Excel.XlReferenceStyle.xlR1C1)
        _ScenarioRngs(iAdj - 1, 1) = sWksRng & sActualMarketPotentialValueAddress

        ' Heading columns are added in the same guarded order used to size i, so every iAdj - 1
        ' written here stays within the rows allocated above.
        If _bVaryParameters Then
            If Not _dMarketPortential = 0 Then
                iAdj += 1

                _wksAnalysis.Columns(Rng.Offset(_iRow, _iCol + iAdj).Column).ColumnWidth = 12.14

                SetCell(Rng.Offset(_iRow, _iCol + iAdj), "Market Potential=" & dNew_MarketPotential_hi, 10, True, False, 0, False, True, _
                  Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "General")

                _ScenarioRngs(iAdj - 1, 0) = sWksRng & Rng.Offset(_iRow, _iCol + iAdj).AddressLocal(, , Microsoft.Office.Interop.Excel.XlReferenceStyle.xlR1C1)
                _ScenarioRngs(iAdj - 1, 1) = sWksRng & sActualMarketPotentialValueAddress

                iAdj += 1

                ' iLoop has not been assigned yet, so it is 0 and this offset equals iAdj, as on
                ' the neighbouring lines. Giving iLoop a value before this point would move this
                ' width and heading away from the cell whose reference is stored just below.
                _wksAnalysis.Columns(Rng.Offset(_iRow, _iCol + (iLoop + iAdj)).Column).ColumnWidth = 12.14

                SetCell(Rng.Offset(_iRow, _iCol + (iLoop + iAdj)), "Market Potential=" & dNew_MarketPotential_lo, 10, True, False, 0, False, True, _
                  Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "General")

                _ScenarioRngs(iAdj - 1, 0) = sWksRng & Rng.Offset(_iRow, _iCol + iAdj).AddressLocal(, , Microsoft.Office.Interop.Excel.XlReferenceStyle.xlR1C1)
                _ScenarioRngs(iAdj - 1, 1) = sWksRng & sActualMarketPotentialValueAddress
            End If
            ' The p pair comes after the market potential pair, so its offsets depend on whether
            ' that pair was added; the value pass repeats the same increments to stay aligned.
            If Not _dParameterP = 0 Then
                iAdj += 1

                _wksAnalysis.Columns(Rng.Offset(_iRow, _iCol + iAdj).Column).ColumnWidth = 12.14

                SetCell(Rng.Offset(_iRow, _iCol + iAdj), "Parameter p=" & dNew_p_hi, 10, True, False, 0, False, True, _
                  Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "General")

                _ScenarioRngs(iAdj - 1, 0) = sWksRng & Rng.Offset(_iRow, _iCol + iAdj).AddressLocal(, , Microsoft.Office.Interop.Excel.XlReferenceStyle.xlR1C1)
                _ScenarioRngs(iAdj - 1, 1) = sWksRng & sActualMarketPotentialValueAddress

                ' The low column sits directly right of the high column and gets the same width
                ' and heading treatment.
                iAdj += 1

                _wksAnalysis.Columns(Rng.Offset(_iRow, _iCol + iAdj).Column).ColumnWidth = 12.14

                SetCell(Rng.Offset(_iRow, _iCol + iAdj), "Parameter p=" & dNew_p_lo, 10, True, False, 0, False, True, _
                  Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "General")

                _ScenarioRngs(iAdj - 1, 0) = sWksRng & Rng.Offset(_iRow, _iCol + iAdj).AddressLocal(, , Microsoft.Office.Interop.Excel.XlReferenceStyle.xlR1C1)
                _ScenarioRngs(iAdj - 1, 1) = sWksRng & sActualMarketPotentialValueAddress
            End If
            If Not _dParameterQ = 0 Then
                iAdj += 1

                _wksAnalysis.Columns(Rng.Offset(_iRow, _iCol + iAdj).Column).ColumnWidth = 12.14

                SetCell(Rng.Offset(_iRow, _iCol + iAdj), "Parameter q=" & dNew_q_hi, 10, True, False, 0, False, True, _
                  Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "General")

                _ScenarioRngs(iAdj - 1, 0) = sWksRng & Rng.Offset(_iRow, _iCol + iAdj).AddressLocal(, , Microsoft.Office.Interop.Excel.XlReferenceStyle.xlR1C1)
                _ScenarioRngs(iAdj - 1, 1) = sWksRng & sActualMarketPotentialValueAddress

                iAdj += 1

                _wksAnalysis.Columns(Rng.Offset(_iRow, _iCol + iAdj).Column).ColumnWidth = 12.14

                SetCell(Rng.Offset(_iRow, _iCol + iAdj), "Parameter q=" & dNew_q_lo, 10, True, False, 0, False, True, _
                  Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "General")

                _ScenarioRngs(iAdj - 1, 0) = sWksRng & Rng.Offset(_iRow, _iCol + iAdj).AddressLocal(, , Microsoft.Office.Interop.Excel.XlReferenceStyle.xlR1C1)
                _ScenarioRngs(iAdj - 1, 1) = sWksRng & sActualMarketPotentialValueAddress
            End If
        End If
        Trace.WriteLine("       added Column headings text " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        ' The column-heading row runs from the row-heading column to the last scenario column;
        ' iAdj now equals the scenario count i computed at the top.
        Sen_Rng = _wksAnalysis.Range(Rng.Offset(_iRow, _iCol), Rng.Offset(_iRow, _iCol + iAdj))
        Trace.WriteLine("       formatting Column headings for " & Sen_Rng.Address.ToString() & " " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        With Sen_Rng
            .Interior.ColorIndex = 15
            .Interior.Pattern = Microsoft.Office.Interop.Excel.XlPattern.xlPatternSolid
            .BorderAround(Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous, Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin)
            ' Here the inside borders are vertical, separating the scenario headings, whereas the
            ' row-heading column used horizontal ones.
            If .Columns.Count > 1 Or .Rows.Count > 1 Then
                With .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideVertical)
                    .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                    .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
                    .ColorIndex = Microsoft.Office.Interop.Excel.XlColorIndex.xlColorIndexAutomatic
                End With
            End If
        End With
        Trace.WriteLine("       formated Column headings for " & Sen_Rng.Address.ToString() & " " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        ' The data area is everything right of the heading column and below the heading row, down
        ' to the last period row. FormatDataArea runs before any values go in, so the per-cell
        ' settings made later are applied on top of it.
        FormatDataArea(_wksAnalysis.Range(Rng.Offset(_iRow + 1, _iCol + 1), Rng.Offset(_iRow + (_iForecastPeriods + 4), _iCol + iAdj)))

        Trace.WriteLine("       adding row heading text  " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        ' The three rows under the heading hold each column's market potential, p and q, which is
        ' why period rows start at offset 4.
        SetCell(Rng.Offset(_iRow + 1, _iCol), "Total Market Potential", 10, True, False, 0, False, True, _
          Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "General")
        SetCell(Rng.Offset(_iRow + 2, _iCol), "Parameter p", 10, True, False, 0, False, True, _
          Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "General")
        SetCell(Rng.Offset(_iRow + 3, _iCol), "Parameter q", 10, True, False, 0, False, True, _
          Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "General")
        ' Periods run from 0 through _iForecastPeriods inclusive, giving _iForecastPeriods + 1
        ' period rows, the same index range read from every forecast array.
        For iLoop = 0 To _iForecastPeriods
            SetCell(Rng.Offset(_iRow + iLoop + 4, _iCol), CStr(iLoop), 10, True, False, 0, False, True, _
              Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "General")
        Next
        Trace.WriteLine("       added row heading text  " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        ' The value pass restarts at the base column and must increment iAdj under exactly the
        ' same conditions as the heading pass. Otherwise values would land under the wrong heading
        ' and the _ScenarioRngs rows would mismatch.
        iAdj = 1
        ' This array is sized once and the same instance is passed to every ForecastedValues call
        ' in this method, not a fresh one per call.
        ReDim dMktPotentialForecast(_iForecastPeriods)
        ' The base scenario uses the fitted parameters unchanged.
        dValues = ForecastedValues(Actual_MarketPotential, Actual_p, Actual_q, _
         _iForecastPeriods, dMktPotentialForecast)
        ' The base column shows market potential with format "0", while the varied columns use
        ' "0.0". Each parameter cell also gets interior colour index 36, setting the three
        ' parameter rows apart from the forecast rows.
        SetCell(Rng.Offset(_iRow + 1, _iCol + iAdj), CStr(Actual_MarketPotential), 10, True, False, 0, False, True, _
          Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "0")
        Rng.Offset(_iRow + 1, _iCol + iAdj).Interior.ColorIndex = 36
        SetCell(Rng.Offset(_iRow + 2, _iCol + iAdj), CStr(Actual_p), 10, True, False, 0, False, True, _
          Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "0.000")
        Rng.Offset(_iRow + 2, _iCol + iAdj).Interior.ColorIndex = 36
        SetCell(Rng.Offset(_iRow + 3, _iCol + iAdj), CStr(Actual_q), 10, True, False, 0, False, True, _
          Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "0.000")
        Rng.Offset(_iRow + 3, _iCol + iAdj).Interior.ColorIndex = 36

        ' Forecast values are written one cell at a time, converted with CStr, one row per period.
        For iLoop = 0 To _iForecastPeriods
            SetCell(Rng.Offset(_iRow + iLoop + 4, _iCol + iAdj), CStr(dValues(iLoop)), 10, False, False, 0, False, True, _
              Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "0.00")
        Next
        ' Column 2 receives the absolute R1C1 range of this column's forecast cells, completing
        ' the scenario row begun in the heading pass.
        _ScenarioRngs(iAdj - 1, 2) = _
         sWksRng & _wksAnalysis.Range(Rng.Offset(_iRow + 4, _iCol + iAdj), Rng.Offset(_iRow + 4 + _iForecastPeriods, _iCol + iAdj)).AddressLocal(, , Microsoft.Office.Interop.Excel.XlReferenceStyle.xlR1C1)

        If _bVaryParameters Then
            If Not _dMarketPortential = 0 Then
                iAdj += 1
                ' Each varied column changes one parameter and keeps the other two at their fitted
                ' values, so it differs from the base only in the parameter named in its heading.
                dValues = ForecastedValues(dNew_MarketPotential_hi, Actual_p, Actual_q, _
                 _iForecastPeriods, dMktPotentialForecast)
                SetCell(Rng.Offset(_iRow + 1, _iCol + iAdj), CStr(dNew_MarketPotential_hi), 10, True, False, 0, False, True, _
                  Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "0.0")
                Rng.Offset(_iRow + 1, _iCol + iAdj).Interior.ColorIndex = 36
                SetCell(Rng.Offset(_iRow + 2, _iCol + iAdj), CStr(Actual_p), 10, True, False, 0, False, True, _
                  Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "0.000")
                Rng.Offset(_iRow + 2, _iCol + iAdj).Interior.ColorIndex = 36
                SetCell(Rng.Offset(_iRow + 3, _iCol + iAdj), CStr(Actual_q), 10, True, False, 0, False, True, _
                  Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "0.000")
                Rng.Offset(_iRow + 3, _iCol + iAdj).Interior.ColorIndex = 36

                For iLoop = 0 To _iForecastPeriods
                    SetCell(Rng.Offset(_iRow + iLoop + 4, _iCol + iAdj), CStr(dValues(iLoop)), 10, False, False, 0, False, True, _
                      Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "0.00")
                Next
                _ScenarioRngs(iAdj - 1, 2) = _
                 sWksRng & _wksAnalysis.Range(Rng.Offset(_iRow + 4, _iCol + iAdj), Rng.Offset(_iRow + 4 + _iForecastPeriods, _iCol + iAdj)).AddressLocal(, , Microsoft.Office.Interop.Excel.XlReferenceStyle.xlR1C1)
                ' The low column follows directly right of the high one, with the same layout and
                ' a fresh forecast.
                iAdj += 1
                dValues = ForecastedValues(dNew_MarketPotential_lo, Actual_p, Actual_q, _
                 _iForecastPeriods, dMktPotentialForecast)
                SetCell(Rng.Offset(_iRow + 1, _iCol + iAdj), CStr(dNew_MarketPotential_lo), 10, True, False, 0, False, True, _
                  Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "0.0")
                Rng.Offset(_iRow + 1, _iCol + iAdj).Interior.ColorIndex = 36
                SetCell(Rng.Offset(_iRow + 2, _iCol + iAdj), CStr(Actual_p), 10, True, False, 0, False, True, _
                  Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "0.000")
                Rng.Offset(_iRow + 2, _iCol + iAdj).Interior.ColorIndex = 36
                SetCell(Rng.Offset(_iRow + 3, _iCol + iAdj), CStr(Actual_q), 10, True, False, 0, False, True, _
                  Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "0.000")
                Rng.Offset(_iRow + 3, _iCol + iAdj).Interior.ColorIndex = 36

                For iLoop = 0 To _iForecastPeriods
                    SetCell(Rng.Offset(_iRow + iLoop + 4, _iCol + iAdj), CStr(dValues(iLoop)), 10, False, False, 0, False, True, _
                      Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "0.00")
                Next
                _ScenarioRngs(iAdj - 1, 2) = _
                 sWksRng & _wksAnalysis.Range(Rng.Offset(_iRow + 4, _iCol + iAdj), Rng.Offset(_iRow + 4 + _iForecastPeriods, _iCol + iAdj)).AddressLocal(, , Microsoft.Office.Interop.Excel.XlReferenceStyle.xlR1C1)
            End If
            ' The p columns pass dNew_p_hi and dNew_p_lo, already rounded and clamped, to the
            ' forecast and show them in the p row, with market potential and q left at their
            ' fitted values.
            If Not _dParameterP = 0 Then
                iAdj += 1
                dValues = ForecastedValues(Actual_MarketPotential, dNew_p_hi, Actual_q, _
                 _iForecastPeriods, dMktPotentialForecast)
                SetCell(Rng.Offset(_iRow + 1, _iCol + iAdj), CStr(Actual_MarketPotential), 10, True, False, 0, False, True, _
                  Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "0.0")
                Rng.Offset(_iRow + 1, _iCol + iAdj).Interior.ColorIndex = 36
                SetCell(Rng.Offset(_iRow + 2, _iCol + iAdj), CStr(dNew_p_hi), 10, True, False, 0, False, True, _
                  Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "0.000")
                Rng.Offset(_iRow + 2, _iCol + iAdj).Interior.ColorIndex = 36
                SetCell(Rng.Offset(_iRow + 3, _iCol + iAdj), CStr(Actual_q), 10, True, False, 0, False, True, _
                  Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "0.000")
                Rng.Offset(_iRow + 3, _iCol + iAdj).Interior.ColorIndex = 36

                For iLoop = 0 To _iForecastPeriods
                    SetCell(Rng.Offset(_iRow + iLoop + 4, _iCol + iAdj), CStr(dValues(iLoop)), 10, False, False, 0, False, True, _
                      Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "0.00")
                Next
                _ScenarioRngs(iAdj - 1, 2) = _
                 sWksRng & _wksAnalysis.Range(Rng.Offset(_iRow + 4, _iCol + iAdj), Rng.Offset(_iRow + 4 + _iForecastPeriods, _iCol + iAdj)).AddressLocal(, , Microsoft.Office.Interop.Excel.XlReferenceStyle.xlR1C1)
                iAdj += 1
                dValues = ForecastedValues(Actual_MarketPotential, dNew_p_lo, Actual_q, _
                 _iForecastPeriods, dMktPotentialForecast)
                SetCell(Rng.Offset(_iRow + 1, _iCol + iAdj), CStr(Actual_MarketPotential), 10, True, False, 0, False, True, _
                  Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "0.0")
                Rng.Offset(_iRow + 1, _iCol + iAdj).Interior.ColorIndex = 36
                SetCell(Rng.Offset(_iRow + 2, _iCol + iAdj), CStr(dNew_p_lo), 10, True, False, 0, False, True, _
                  Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "0.000")
                Rng.Offset(_iRow + 2, _iCol + iAdj).Interior.ColorIndex = 36
                SetCell(Rng.Offset(_iRow + 3, _iCol + iAdj), CStr(Actual_q), 10, True, False, 0, False, True, _
                  Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "0.000")
                Rng.Offset(_iRow + 3, _iCol + iAdj).Interior.ColorIndex = 36

                For iLoop = 0 To _iForecastPeriods
                    SetCell(Rng.Offset(_iRow + iLoop + 4, _iCol + iAdj), CStr(dValues(iLoop)), 10, False, False, 0, False, True, _
                      Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "0.00")
                Next
                _ScenarioRngs(iAdj - 1, 2) = _
                 sWksRng & _wksAnalysis.Range(Rng.Offset(_iRow + 4, _iCol + iAdj), Rng.Offset(_iRow + 4 + _iForecastPeriods, _iCol + iAdj)).AddressLocal(, , Microsoft.Office.Interop.Excel.XlReferenceStyle.xlR1C1)
            End If
            ' The q pair always comes last, so when all three deltas are nonzero it fills scenario
            ' rows 5 and 6.
            If Not _dParameterQ = 0 Then
                iAdj += 1
                dValues = ForecastedValues(Actual_MarketPotential, Actual_p, dNew_q_hi, _
                 _iForecastPeriods, dMktPotentialForecast)
                SetCell(Rng.Offset(_iRow + 1, _iCol + iAdj), CStr(Actual_MarketPotential), 10, True, False, 0, False, True, _
                  Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "0.0")
                Rng.Offset(_iRow + 1, _iCol + iAdj).Interior.ColorIndex = 36
                SetCell(Rng.Offset(_iRow + 2, _iCol + iAdj), CStr(Actual_p), 10, True, False, 0, False, True, _
                  Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "0.000")
                Rng.Offset(_iRow + 2, _iCol + iAdj).Interior.ColorIndex = 36
                SetCell(Rng.Offset(_iRow + 3, _iCol + iAdj), CStr(dNew_q_hi), 10, True, False, 0, False, True, _
                  Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "0.000")
                Rng.Offset(_iRow + 3, _iCol + iAdj).Interior.ColorIndex = 36

                For iLoop = 0 To _iForecastPeriods
                    SetCell(Rng.Offset(_iRow + iLoop + 4, _iCol + iAdj), CStr(dValues(iLoop)), 10, False, False, 0, False, True, _
                      Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "0.00")
                Next
                _ScenarioRngs(iAdj - 1, 2) = _
                 sWksRng & _wksAnalysis.Range(Rng.Offset(_iRow + 4, _iCol + iAdj), Rng.Offset(_iRow + 4 + _iForecastPeriods, _iCol + iAdj)).AddressLocal(, , Microsoft.Office.Interop.Excel.XlReferenceStyle.xlR1C1)
                iAdj += 1
                dValues = ForecastedValues(Actual_MarketPotential, Actual_p, dNew_q_lo, _
                 _iForecastPeriods, dMktPotentialForecast)
                SetCell(Rng.Offset(_iRow + 1, _iCol + iAdj), CStr(Actual_MarketPotential), 10, True, False, 0, False, True, _
                  Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "0.0")
                Rng.Offset(_iRow + 1, _iCol + iAdj).Interior.ColorIndex = 36
                SetCell(Rng.Offset(_iRow + 2, _iCol + iAdj), CStr(Actual_p), 10, True, False, 0, False, True, _
                  Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "0.000")
                Rng.Offset(_iRow + 2, _iCol + iAdj).Interior.ColorIndex = 36
                SetCell(Rng.Offset(_iRow + 3, _iCol + iAdj), CStr(dNew_q_lo), 10, True, False, 0, False, True, _
                  Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "0.000")
                Rng.Offset(_iRow + 3, _iCol + iAdj).Interior.ColorIndex = 36

                For iLoop = 0 To _iForecastPeriods
                    SetCell(Rng.Offset(_iRow + iLoop + 4, _iCol + iAdj), CStr(dValues(iLoop)), 10, False, False, 0, False, True, _
                      Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter, "0.00")
                Next
                _ScenarioRngs(iAdj - 1, 2) = _
                 sWksRng & _wksAnalysis.Range(Rng.Offset(_iRow + 4, _iCol + iAdj), Rng.Offset(_iRow + 4 + _iForecastPeriods, _iCol + iAdj)).AddressLocal(, , Microsoft.Office.Interop.Excel.XlReferenceStyle.xlR1C1)
            End If
        End If
        ' The filled array is appended as one entry, so each call adds one table's references to
        ' _SensitivityChartRngs. The next ReDim of _ScenarioRngs creates a new array, so this
        ' entry is not overwritten by a later table.
        _SensitivityChartRngs.Add(_ScenarioRngs)
    End Sub
End Class
