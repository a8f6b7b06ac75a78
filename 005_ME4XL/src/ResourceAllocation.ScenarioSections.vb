' Builds one three-row block of the resource-allocation template sheet: a title, a description, a
' grey label column for the effort and outcome rows, a heading row of segments and, for scenario
' sections, columns for totals and net margins. What else is drawn depends on the section. The
' base and recommended scenarios get totals columns, a net-margin formula seeded with zero and
' dashed entry boxes, while the costs and gross margins section gets only its per-segment entry
' area. The code works from shared cursor state, with _rngTmpl as the anchor, _iRow and _iCol as
' offsets and _iSegments as the segment column count, and it advances _iRow by exactly two. It
' stores cell addresses in RAPref and in range and address fields of the class so that later code
' can define named ranges and build sums. Interactive templates have their entry cells filled from
' per-segment arrays, while simple templates get placeholder unit labels.
Imports Microsoft.Office.Interop
Imports PLUSManaged

Partial Public Class ResourceAllocation

    ''' <summary>
    ''' Offsets are relative to _rngTmpl. With _iSegments = 3 and _iCol = 0, the block uses column 0
    ''' for labels, columns 1 to 3 for segments, column 4 for totals and column 5 for net margins,
    ''' the last two in scenario sections only. On return _iRow is left on the heading row, so the
    ''' caller must move past the effort and outcome rows before drawing the next block.
    ''' </summary>
    Private Sub FormatScenarios(ByVal sTitle As String, ByVal sDesc As String, ByVal eSection As enSection)

        ' Declared as Object so that Range members such as Address, Interior and BorderAround are
        ' resolved at run time. It is reused for each range that is formatted in turn.
        Dim Target As Object

        'add title
        SetCell(_rngTmpl.Offset(_iRow, _iCol), sTitle, 14, True, True, 41, False, False, Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter, "General")
        ' _iRow moves down once after the title and once after the description, so from here on
        ' _iRow is the heading row and _iRow+1 and _iRow+2 are the effort and outcome rows.
        _iRow = _iRow + 1

        'add title description
        SetCell(_rngTmpl.Offset(_iRow, _iCol), sDesc, 10, True, False, 48, False, False, Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter, "General")
        _iRow = _iRow + 1

        'Add Segments/efforts/outcomes label
        SetCell(_rngTmpl.Offset(_iRow, _iCol), "Efforts and outcomes / Segments", 10, True, False, 0, False, True, Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter, "General")

        ' Each trace line carries a H:mm:ss:ffff timestamp and is flushed at once, so the time
        ' spent between formatting steps reaches the listeners as each step happens.
        Trace.WriteLine("       formatting Row headings " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        ' The row-heading block is always three cells tall in the label column: the heading label,
        ' the effort unit row and the outcome unit row.
        Target = _wksRATmpl.Range(_rngTmpl.Offset(_iRow, _iCol), _rngTmpl.Offset(_iRow + 2, _iCol))
        Trace.WriteLine("       formatting Row headings for " & Target.Address.ToString & " " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        With Target
            'Set the interior color
            .Interior.ColorIndex = 15
            .Interior.Pattern = Excel.XlPattern.xlPatternSolid
            'Format Row headings
            .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
            ' Inside borders are requested only for ranges of more than one cell. This range
            ' always has three rows, so the horizontal separators are always drawn.
            If .Columns.Count > 1 Or .Rows.Count > 1 Then
                'Add Inside Bottom Border for Headings
                With .Borders(Excel.XlBordersIndex.xlInsideHorizontal)
                    .LineStyle = Excel.XlLineStyle.xlContinuous
                    .Weight = Excel.XlBorderWeight.xlThin
                    .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
                End With
            End If
        End With
        Trace.WriteLine("       formated Row headings for " & Target.Address.ToString & " " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        Trace.WriteLine("       adding row heading text  " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        'This section of the wizard fills a worksheet cell with the
        'appropriate label for the user to input information into

        Select Case _CurrentJob
            ' Simple templates get prompt text that the user overwrites, and interactive templates
            ' get the unit labels already held in _sEffortUnit and _sOutcomeUnit. Any other job
            ' value leaves both label cells empty.
            Case enReAllocation.SimpleTemplate
                'Add Effort Unit Label
                SetCell(_rngTmpl.Offset(_iRow + 1, _iCol), "Enter effort unit label here", 10, False, False, 0, False, True, Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter, "General")

                'Add Outcome Unit Label
                SetCell(_rngTmpl.Offset(_iRow + 2, _iCol), "Enter outcome unit label here", 10, False, False, 0, False, True, Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter, "General")

            Case enReAllocation.InteractiveTemplate
                'Add Effort Unit Label
                SetCell(_rngTmpl.Offset(_iRow + 1, _iCol), _sEffortUnit, 10, False, False, 0, False, True, Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter, "General")

                'Add Outcome Unit Label
                SetCell(_rngTmpl.Offset(_iRow + 2, _iCol), _sOutcomeUnit, 10, False, False, 0, False, True, Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter, "General")
        End Select

        'define the column heading range for each section
        Select Case eSection
            Case enSection.BaseScenario
                ' Scenario headings span the label column, every segment and the two total
                ' columns. With _iSegments = 3 that runs from _iCol to _iCol+5, which is six
                ' cells.
                Target = _wksRATmpl.Range(_rngTmpl.Offset(_iRow, _iCol), _rngTmpl.Offset(_iRow, _iCol + _iSegments + 2))

            Case enSection.RecommendedScenario
                Target = _wksRATmpl.Range(_rngTmpl.Offset(_iRow, _iCol), _rngTmpl.Offset(_iRow, _iCol + _iSegments + 2))

            Case enSection.CostsAndGrossMargins
                ' Costs and gross margins have no total columns, so the heading stops at the last
                ' segment. With _iSegments = 3 that is four cells.
                Target = _wksRATmpl.Range(_rngTmpl.Offset(_iRow, _iCol), _rngTmpl.Offset(_iRow, _iCol + _iSegments))
        End Select

        Trace.WriteLine("       formatting Column headings for " & Target.Address.ToString & " " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        With Target
            'Set the interior color
            .Interior.ColorIndex = 15
            .Interior.Pattern = Excel.XlPattern.xlPatternSolid
            'Format Column headings
            .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
            ' When _iSegments is 0 in the costs section, the heading is a single cell and the
            ' vertical separators are skipped.
            If .Columns.Count > 1 Or .Rows.Count > 1 Then
                'Add Inside Right Border for Column Headings
                With .Borders(Excel.XlBordersIndex.xlInsideVertical)
                    .LineStyle = Excel.XlLineStyle.xlContinuous
                    .Weight = Excel.XlBorderWeight.xlThin
                    .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
                End With
            End If
        End With
        Trace.WriteLine("       formated Column headings for " & Target.Address.ToString & " " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        Trace.WriteLine("       adding Column headings text " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        'Add Segment Text
        AddSegmentsText(_wksRATmpl, _rngTmpl, eSection, False)

        Select Case eSection
            ' Row header addresses are sheet-qualified A1 references with the dollar signs
            ' stripped. For example, a sheet named Data and the cell $B$6 give "Data!B6".
            Case enSection.BaseScenario
                'Save address to define named ranges when preferences are saved
                _sRowHeaderAddress(0) = _rngTmpl.worksheet.name & "!" & _
                _rngTmpl.Offset(_iRow + 1, _iCol).AddressLocal(, , Excel.XlReferenceStyle.xlA1).Replace("$", "")
                _sRowHeaderAddress(1) = _rngTmpl.worksheet.name & "!" & _
                _rngTmpl.Offset(_iRow + 2, _iCol).AddressLocal(, , Excel.XlReferenceStyle.xlA1).Replace("$", "")

                'Add Base Scenario Total Costs text
                SetCell(_rngTmpl.Offset(_iRow, _iCol + _iSegments + 1), "Total costs / Total gross margins", 10, False, False, 0, False, True, Excel.XlHAlign.xlHAlignCenter, Excel.XlHAlign.xlHAlignCenter, "General")
                'Add Base Scenario Total Net Margin text
                SetCell(_rngTmpl.Offset(_iRow, _iCol + _iSegments + 2), "Total net margins", 10, False, False, 0, False, True, Excel.XlHAlign.xlHAlignCenter, Excel.XlHAlign.xlHAlignCenter, "General")

                'define the data area and format it
                Target = _wksRATmpl.Range(_rngTmpl.Offset(_iRow + 1, _iCol + 1), _rngTmpl.Offset(_iRow + 2, _iCol + (_iSegments + 2)))
                ' The data area covers the effort and outcome rows across the segments and both
                ' total columns, and every one of those columns gets the same width of 10.
                FormatDataArea(Target)

                'sets the column widths to all be the same
                Target.Columns.ColumnWidth = 10.0

                ' The segment count is saved as a string. The base scenario range is then saved in
                ' R1C1 form; it covers the heading row through the outcome row but only the
                ' segment columns, leaving out the totals.
                RAPref.NoOfSegments = _iSegments.ToString

                'Save baseline addresses so that the initial column widths and fonts can be set.
                RAPref.BaseScenarioCellRange = "''" & _wksRATmpl.Name & "'!" & _wksRATmpl.Range(_rngTmpl.Offset(_iRow, _iCol + 1), _rngTmpl.Offset(_iRow + 2, _iCol + _iSegments)).Addresslocal(, , Excel.XlReferenceStyle.xlR1C1)

                Trace.WriteLine("       formatting data area for " & Target.Address.ToString & " " & Now.ToString("H:mm:ss:ffff"))
                Trace.Flush()

                Trace.WriteLine("       formatting data area with doted borders headings for " & Target.Address.ToString & " " & Now.ToString("H:mm:ss:ffff"))
                Trace.Flush()

                'put a box around the entry area
                Target = _wksRATmpl.Range(_rngTmpl.Offset(_iRow, _iCol + 1), _rngTmpl.Offset(_iRow + 2, _iCol + _iSegments))
                ' The dashed medium box encloses the heading row and the segment entry cells,
                ' leaving the label column and the totals outside it.
                Target.BorderAround(Excel.XlLineStyle.xlDash, Excel.XlBorderWeight.xlMedium)

                ' Interactive templates prefill each segment's effort and outcome cells from
                ' _arCurrentEfforts and _arCurrentOutcomes at index iSegment, so both arrays need
                ' at least _iSegments elements. When _iSegments is 0 nothing is written.
                If _CurrentJob = enReAllocation.InteractiveTemplate Then
                    'iSegment is the number of colums offset
                    For iSegment As Integer = 0 To _iSegments - 1
                        'Add Effort Correlation Label Cell for each segment
                        SetCell(_wksRATmpl.Range(_rngTmpl.Offset(_iRow + 1, _iCol + iSegment + 1), _rngTmpl.Offset(_iRow + 1, _iCol + iSegment + 1)), CStr(_arCurrentEfforts(iSegment)), 10, False, False, 0, False, True, Excel.XlHAlign.xlHAlignCenter, Excel.XlHAlign.xlHAlignCenter, "General")
                        'Add Outcome Correlation Label Cell for each segment
                        SetCell(_wksRATmpl.Range(_rngTmpl.Offset(_iRow + 2, _iCol + iSegment + 1), _rngTmpl.Offset(_iRow + 2, _iCol + iSegment + 1)), CStr(_arCurrentOutcomes(iSegment)), 10, False, False, 0, False, True, Excel.XlHAlign.xlHAlignCenter, Excel.XlHAlign.xlHAlignCenter, "General")
                    Next
                End If

                ' The effort row of the net margin column has no value of its own, so it is only
                ' shaded grey like the headings.
                Target = _wksRATmpl.Range(_rngTmpl.Offset(_iRow + 1, _iCol + _iSegments + 2), _rngTmpl.Offset(_iRow + 1, _iCol + _iSegments + 2))
                With Target
                    'Set the interior color
                    .Interior.ColorIndex = 15
                    .Interior.Pattern = Excel.XlPattern.xlPatternSolid
                End With

                'Set the total cells to 0
                SetCell(_wksRATmpl.Range(_rngTmpl.Offset(_iRow + 1, _iCol + _iSegments + 1), _rngTmpl.Offset(_iRow + 2, _iCol + _iSegments + 1)), CStr(0), 10, False, False, 0, False, True, Excel.XlHAlign.xlHAlignCenter, Excel.XlHAlign.xlHAlignCenter, "$#,##0")
                ' The net margin cell is seeded with 0 so that it takes the currency format. The
                ' formula written below replaces the value, but Excel keeps the number format.
                SetCell(_wksRATmpl.Range(_rngTmpl.Offset(_iRow + 2, _iCol + _iSegments + 2), _rngTmpl.Offset(_iRow + 2, _iCol + _iSegments + 2)), CStr(0), 10, False, False, 0, False, True, Excel.XlHAlign.xlHAlignCenter, Excel.XlHAlign.xlHAlignCenter, "$#,##0")

                ' In the totals column the effort row holds total costs and the outcome row holds
                ' total gross margins, matching the "Total costs / Total gross margins" heading.
                ' Stripping the dollar signs makes the net margin formula relative; for example,
                ' totals in F6 and F7 give "= F7 - F6".
                Dim sCostAddress As String = _rngTmpl.Offset(_iRow + 1, _iCol + _iSegments + 1).Address(, , Excel.XlReferenceStyle.xlA1)
                Dim sGrossMarginAddress As String = _rngTmpl.Offset(_iRow + 2, _iCol + _iSegments + 1).Address(, , Excel.XlReferenceStyle.xlA1)

                'Add net margin formula
                _rngTmpl.offset(_iRow + 2, _iCol + _iSegments + 2).formula = "= " & sGrossMarginAddress.Replace("$", "") & " - " & sCostAddress.Replace("$", "")
                ' Locking a cell only takes effect once the worksheet is protected.
                _rngTmpl.offset(_iRow + 2, _iCol + _iSegments + 2).locked = True

                ' These fields keep the base effort and outcome segment cells and their total
                ' cells for later totalling code. Each total is a single-cell range built from two
                ' identical corners.
                _rngSumOfBaseEffort = _wksRATmpl.range(_rngTmpl.Offset(_iRow + 1, _iCol + 1), _rngTmpl.Offset(_iRow + 1, _iCol + _iSegments))
                _rngSumOfBaseOutcome = _wksRATmpl.range(_rngTmpl.Offset(_iRow + 2, _iCol + 1), _rngTmpl.Offset(_iRow + 2, _iCol + _iSegments))
                _rngTotalBaseEffort = _wksRATmpl.Range(_rngTmpl.Offset(_iRow + 1, _iCol + _iSegments + 1), _rngTmpl.Offset(_iRow + 1, _iCol + _iSegments + 1))
                _rngTotalBaseOutcome = _wksRATmpl.Range(_rngTmpl.Offset(_iRow + 2, _iCol + _iSegments + 1), _rngTmpl.Offset(_iRow + 2, _iCol + _iSegments + 1))

            ' This section has no total or net margin headings. Its entry area is only the two
            ' rows under the segment headings.
            Case enSection.CostsAndGrossMargins

                'here we indicate the area where our data entry should go.
                FormatDataArea(_wksRATmpl.Range(_rngTmpl.Offset(_iRow + 1, _iCol + 1), _rngTmpl.Offset(_iRow + 2, _iCol + _iSegments)))

                'Save address to define named ranges when preferences are saved
                RAPref.CostsAndGrossMarginsCellRange = "''" & _wksRATmpl.Name & "'!" & _wksRATmpl.Range(_rngTmpl.Offset(_iRow + 1, _iCol + 1), _rngTmpl.Offset(_iRow + 2, _iCol + _iSegments)).Addresslocal(, , Excel.XlReferenceStyle.xlR1C1)

                ' Unlike the scenario ranges, the saved CostsAndGrossMarginsCellRange starts at
                ' the effort row, not the heading row. Interactive templates prefill cost per
                ' effort in currency format and margin per outcome in General format, indexed the
                ' same way as in the base loop.
                If _CurrentJob = enReAllocation.InteractiveTemplate Then
                    'iSegment is the number of colums offset
                    For iSegment As Integer = 0 To _iSegments - 1
                        'Add Effort Correlation Label Cell for each segment
                        SetCell(_wksRATmpl.Range(_rngTmpl.Offset(_iRow + 1, _iCol + iSegment + 1), _rngTmpl.Offset(_iRow + 1, _iCol + iSegment + 1)), CStr(_arCostPerEfforts(iSegment)), 10, False, False, 0, False, True, Excel.XlHAlign.xlHAlignCenter, Excel.XlHAlign.xlHAlignCenter, "$#,##0")
                        'Add Outcome Correlation Label Cell for each segment
                        SetCell(_wksRATmpl.Range(_rngTmpl.Offset(_iRow + 2, _iCol + iSegment + 1), _rngTmpl.Offset(_iRow + 2, _iCol + iSegment + 1)), CStr(_arMarginPerOutcome(iSegment)), 10, False, False, 0, False, True, Excel.XlHAlign.xlHAlignCenter, Excel.XlHAlign.xlHAlignCenter, "General")
                    Next
                End If

                'save addresses for the cost and margin cell ranges
                _sSumOfCostRange = _rngTmpl.Offset(_iRow + 1, _iCol + 1).Address(, , Excel.XlReferenceStyle.xlA1) & _
                ":" & _rngTmpl.Offset(_iRow + 1, _iCol + _iSegments).Address(, , Excel.XlReferenceStyle.xlA1)
                ' The cost and margin ranges are kept as A1 strings that keep their dollar signs,
                ' for example "$B$6:$D$6", whereas the row header addresses have them stripped.
                _sSumOfMarginRange = _rngTmpl.Offset(_iRow + 2, _iCol + 1).Address(, , Excel.XlReferenceStyle.xlA1) & _
                ":" & _rngTmpl.Offset(_iRow + 2, _iCol + _iSegments).Address(, , Excel.XlReferenceStyle.xlA1)

            ' The recommended section repeats the base layout, but its segment cells are not
            ' prefilled, and its net margin cell is recorded as the target.
            Case enSection.RecommendedScenario

                'Add Recommended Scenario Total Costs text
                SetCell(_rngTmpl.Offset(_iRow, _iCol + _iSegments + 1), "Total costs / Total gross margins", 10, False, False, 0, False, True, Excel.XlHAlign.xlHAlignCenter, Excel.XlHAlign.xlHAlignCenter, "General")
                'Add Recommended Scenario Total Net Margin text
                SetCell(_rngTmpl.Offset(_iRow, _iCol + _iSegments + 2), "Total net margins", 10, False, False, 0, False, True, Excel.XlHAlign.xlHAlignCenter, Excel.XlHAlign.xlHAlignCenter, "General")

                ' FormatDataArea covers the total columns here too, the same area the base section
                ' formats.
                FormatDataArea(_wksRATmpl.Range(_rngTmpl.Offset(_iRow + 1, _iCol + 1), _rngTmpl.Offset(_iRow + 2, _iCol + (_iSegments + 2))))

                RAPref.RecommendedScenarioCellRange = "''" & _wksRATmpl.Name & "'!" & _wksRATmpl.Range(_rngTmpl.Offset(_iRow, _iCol + 1), _rngTmpl.Offset(_iRow + 2, _iCol + _iSegments)).AddressLocal(, , Excel.XlReferenceStyle.xlR1C1)
                ' TargetCellRange points in R1C1 form at the net margin cell, which sits in the
                ' outcome row of the last column. Cells(1, 1) on that single cell is the cell
                ' itself.
                RAPref.TargetCellRange = "''" & _wksRATmpl.Name & "'!" & _rngTmpl.Offset(_iRow + 2, _iCol + (_iSegments + 2)).Cells(1, 1).AddressLocal(, , Excel.XlReferenceStyle.xlR1C1)

                Trace.WriteLine("       formatting data area for " & Target.Address.ToString & " " & Now.ToString("H:mm:ss:ffff"))
                Trace.Flush()

                Trace.WriteLine("       formatting data area with doted borders headings for " & Target.Address.ToString & " " & Now.ToString("H:mm:ss:ffff"))
                Trace.Flush()

                'put a box around the entry area
                Target = _wksRATmpl.Range(_rngTmpl.Offset(_iRow, _iCol + 1), _rngTmpl.Offset(_iRow + 2, _iCol + _iSegments))
                Target.BorderAround(Excel.XlLineStyle.xlDash, Excel.XlBorderWeight.xlMedium)

                Target = _wksRATmpl.Range(_rngTmpl.Offset(_iRow + 1, _iCol + _iSegments + 2), _rngTmpl.Offset(_iRow + 1, _iCol + _iSegments + 2))
                With Target
                    'Set the interior color
                    .Interior.ColorIndex = 15
                    .Interior.Pattern = Excel.XlPattern.xlPatternSolid
                End With

                'put a box around the target cell
                Target = _wksRATmpl.Range(_rngTmpl.Offset(_iRow + 2, _iCol + _iSegments + 2), _rngTmpl.Offset(_iRow + 2, _iCol + _iSegments + 2))
                ' The target cell gets its own dashed box so that it stands apart from the entry
                ' area.
                Target.BorderAround(Excel.XlLineStyle.xlDash, Excel.XlBorderWeight.xlMedium)

                'Set the total cells to 0
                SetCell(_wksRATmpl.Range(_rngTmpl.Offset(_iRow + 1, _iCol + _iSegments + 1), _rngTmpl.Offset(_iRow + 2, _iCol + _iSegments + 1)), CStr(0), 10, False, False, 0, False, True, Excel.XlHAlign.xlHAlignCenter, Excel.XlHAlign.xlHAlignCenter, "$#,##0")
                SetCell(_wksRATmpl.Range(_rngTmpl.Offset(_iRow + 2, _iCol + _iSegments + 2), _rngTmpl.Offset(_iRow + 2, _iCol + _iSegments + 2)), CStr(0), 10, False, False, 0, False, True, Excel.XlHAlign.xlHAlignCenter, Excel.XlHAlign.xlHAlignCenter, "$#,##0")

                'get the addresses of the cost and gross margin cells
                Dim sCostAddress As String = _rngTmpl.Offset(_iRow + 1, _iCol + _iSegments + 1).Address(, , Excel.XlReferenceStyle.xlA1)
                Dim sGrossMarginAddress As String = _rngTmpl.Offset(_iRow + 2, _iCol + _iSegments + 1).Address(, , Excel.XlReferenceStyle.xlA1)

                'Add net margin formula
                _rngTmpl.offset(_iRow + 2, _iCol + _iSegments + 2).formula = "= " & sGrossMarginAddress.Replace("$", "") & " - " & sCostAddress.Replace("$", "")
                ' This is the same net margin formula as in the base scenario: this block's gross
                ' margin total minus its cost total.
                _rngTmpl.offset(_iRow + 2, _iCol + _iSegments + 2).locked = True

                ' The recommended segment ranges are stored as absolute A1 strings, while only the
                ' two totals are kept as Range objects.
                _sSumOfRecommendedEffortRange = _rngTmpl.Offset(_iRow + 1, _iCol + 1).Address(, , Excel.XlReferenceStyle.xlA1) & _
                ":" & _rngTmpl.Offset(_iRow + 1, _iCol + _iSegments).Address(, , Excel.XlReferenceStyle.xlA1)
                _sSumOfRecommendedOutcomeRange = _rngTmpl.Offset(_iRow + 2, _iCol + 1).Address(, , Excel.XlReferenceStyle.xlA1) & _
                ":" & _rngTmpl.Offset(_iRow + 2, _iCol + _iSegments).Address(, , Excel.XlReferenceStyle.xlA1)

                _rngTotalRecommendedEffort = _wksRATmpl.Range(_rngTmpl.Offset(_iRow + 1, _iCol + _iSegments + 1), _rngTmpl.Offset(_iRow + 1, _iCol + _iSegments + 1))
                _rngTotalRecommendedOutcome = _wksRATmpl.Range(_rngTmpl.Offset(_iRow + 2, _iCol + _iSegments + 1), _rngTmpl.Offset(_iRow + 2, _iCol + _iSegments + 1))
        End Select

    End Sub


End Class
