' Builds the CLV analysis sheet by writing labelled, bordered blocks into _wksAnalysis, anchored
' at cell B2. The single method uses the class-level _iRow and _iCol as a cursor offset from that
' anchor, so each block starts where the previous one left _iRow. When _bMARG is set, the margin
' block copies the segment table from _rngSeg, adds a lifetime-value column and records the chart
' ranges. The customer-count grid, the customer-base block and the per-segment retention grids
' follow through FormatGrid and FormatCustBaseLifeTimeValue, with the row cursor moved back when
' earlier blocks are skipped.
Imports Microsoft.Office.Interop
Imports ME4XL.CLVAnalysis.CLVPreferences
Partial Public Class CLVAnalysis
#Region "Data Declarations"
    ''' <summary>
    ''' Row offset from the B2 anchor; it is reset to 0 at the start of FormatCLVAnalysis and
    ''' advanced as each block is written.
    ''' </summary>
    Dim _iRow As Integer ' Current Row Position
    Dim _iCol As Integer 'Current Column Position

    ''' <summary>
    ''' Worksheet range of the segment label cells, set by the margin block for charting; it is held
    ''' as Object rather than as Excel.Range.
    ''' </summary>
    Dim _ChartRngSegments As Object
    Dim _ChartRngCustLifetimeValues As Object ' For holding Exc Chart Range values

#End Region
#Region "CLV Analysis"
    ''' <summary>
    ''' Lays out the sheet in a fixed order: margin block, customer counts, customer-base value,
    ''' then one retention grid per entry in _aRetentionList.
    ''' </summary>
    Private Sub FormatCLVAnalysis()
        Dim rngAnalysis As Excel.Range = _wksAnalysis.Range("B2")
        _wksAnalysis.Activate()
        ' Resetting the cursor makes a repeated call draw from B2 again rather than below the last
        ' output.
        _iRow = 0
        _iCol = 0
        If _bMARG Then
            SetCell(rngAnalysis.Offset(_iRow, _iCol), "Customer Lifetime Value", 14, True, True, 41, False, False, Excel.XlHAlign.xlHAlignGeneral, Excel.XlVAlign.xlVAlignCenter, "General")
            If SelCLVPref.ModelMode = customerMode.Contractual Then
                SetCell(rngAnalysis.Offset(_iRow, _iCol + 4), "Contractual", 12, True, True, 30, False, False, Excel.XlHAlign.xlHAlignRight, Excel.XlVAlign.xlVAlignBottom, "General")
            Else
                SetCell(rngAnalysis.Offset(_iRow, _iCol + 4), "Transactional", 12, True, True, 30, False, False, Excel.XlHAlign.xlHAlignRight, Excel.XlVAlign.xlVAlignBottom, "General")
            End If
            _iRow = _iRow + 1
            SetCell(rngAnalysis.Offset(_iRow, _iCol), "Individual's customer lifetime value (discount rate " & _iDiscFactor & "%), per segment.", 10, True, False, 48, False, False, Excel.XlHAlign.xlHAlignGeneral, Excel.XlVAlign.xlVAlignCenter, "General")
            _wksAnalysis.Columns(rngAnalysis.Column).ColumnWidth = 20
            _iRow = _iRow + 1
            SetCell(rngAnalysis.Offset(_iRow, _iCol), "Segments / Segment description", 10, True, False, 0, False, True, Excel.XlHAlign.xlHAlignGeneral, Excel.XlVAlign.xlVAlignCenter, "General")


            'Format Row headings area
            Dim rngRowSel As Excel.Range
            ' Each trace line is flushed at once, so the timing of every formatting step is
            ' written out while the sheet is still being built.
            Trace.WriteLine("       formatting Row headings " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()

            ' Covers the header row plus _iSegments + 1 rows below it; with _iSegments = 3 and
            ' _iRow = 2 this is B4:B8.
            rngRowSel = _wksAnalysis.Range(rngAnalysis.Offset(_iRow, _iCol), rngAnalysis.Offset(_iRow + _iSegments + 1, _iCol))
            Trace.WriteLine("       formatting Row headings for " & rngRowSel.Address.ToString & " " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()

            With rngRowSel
                .Interior.ColorIndex = 15    'SEGMENT HEADINGS BACKGROUND
                With .Interior
                    .Pattern = Excel.XlPattern.xlPatternSolid
                End With
                .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin, Excel.XlColorIndex.xlColorIndexAutomatic)

                ' Inside borders are requested only when the range spans more than one cell,
                ' because a single cell has no inside edge.
                If .Columns.Count > 1 Or .Rows.Count > 1 Then
                    With .Borders(Excel.XlBordersIndex.xlInsideHorizontal)  'Borders within the format Cells
                        .LineStyle = Excel.XlLineStyle.xlContinuous
                        .Weight = Excel.XlBorderWeight.xlThin
                        .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
                    End With
                End If
            End With
            Trace.WriteLine("       formated Row headings for " & rngRowSel.Address.ToString & " " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()

            Trace.WriteLine("       adding row heading text  " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()

            ' ReDim Preserve to the old length grows the array by exactly one slot, e.g. 2 headers
            ' become 3 with the new one at index 2. The shared array is changed in place, so each
            ' call appends another heading.
            ReDim Preserve _sColHeaders(_sColHeaders.GetLength(0))
            _sColHeaders(_sColHeaders.GetUpperBound(0)) = "Customer lifetime value"


            ' The header row spans the segment-label column plus one cell per header; 3 headers
            ' give B4:E4.
            Dim rngHeaderSel As Excel.Range
            'Format Column Headings
            rngHeaderSel = _wksAnalysis.Range(rngAnalysis.Offset(_iRow, _iCol), rngAnalysis.Offset(_iRow, _iCol + _sColHeaders.GetLength(0)))
            Trace.WriteLine("       formatting Column headings for " & rngHeaderSel.Address.ToString & " " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()

            With rngHeaderSel
                .Interior.ColorIndex = 15    'COLUMN HEADINGS BACKGROUND
                With .Interior
                    .Pattern = Excel.XlPattern.xlPatternSolid
                End With
                .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin, Excel.XlColorIndex.xlColorIndexAutomatic)
                If .Columns.Count > 1 Or .Rows.Count > 1 Then
                    With .Borders(Excel.XlBordersIndex.xlInsideVertical)  'Borders within the format Cells
                        .LineStyle = Excel.XlLineStyle.xlContinuous
                        .Weight = Excel.XlBorderWeight.xlThin
                        .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
                    End With
                End If
            End With
            Trace.WriteLine("       formated Column headings for " & rngHeaderSel.Address.ToString & " " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()

            Trace.WriteLine("       adding Column headings text " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()

            Dim iCounter As Integer
            For iCounter = 0 To _sColHeaders.GetUpperBound(0)
                ' Headers start one column right of the anchor column, which leaves that column
                ' for the segment labels.
                _wksAnalysis.Columns(rngAnalysis.Offset(_iRow, _iCol + (iCounter + 1)).Column).ColumnWidth = 10
                SetCell(rngAnalysis.Offset(_iRow, _iCol + (iCounter + 1)), _sColHeaders.GetValue(iCounter), 10, True, False, 0, False, True, Excel.XlHAlign.xlHAlignCenter, Excel.XlVAlign.xlVAlignCenter, "General")
            Next
            Trace.WriteLine("       added Column headings text " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()

            'Format Data
            FormatDataArea(_wksAnalysis.Range(rngAnalysis.Offset(_iRow + 1, _iCol + 1), rngAnalysis.Offset(_iRow + (_iSegments + 1), _iCol + _sColHeaders.GetLength(0))))

            ' Copies _rngSeg cell by cell below the header row, keeping each source cell's
            ' alignment and number format.
            For c As Integer = 1 To _rngSeg.Columns.Count
                For r As Integer = 1 To _rngSeg.Rows.Count
                    SetCell(rngAnalysis.Offset(_iRow + r, _iCol + (c - 1)), _rngSeg.Cells(r, c).Value, 10, False, False, 0, False, True, _rngSeg.Cells(r, c).HorizontalAlignment, _rngSeg.Cells(r, c).VerticalAlignment, _rngSeg.Cells(r, c).NumberFormat)
                Next
            Next
            'Prepare Range for Chart
            _ChartRngSegments = _wksAnalysis.Range(rngAnalysis.Offset(_iRow + 1, _iCol), rngAnalysis.Offset(_iRow + _iSegments, _iCol))
            ' The value column sits just right of the copied segment columns; both chart ranges
            ' cover _iSegments rows starting below the header.
            _ChartRngCustLifetimeValues = _wksAnalysis.Range(rngAnalysis.Offset(_iRow + 1, _iCol + _rngSeg.Columns.Count), rngAnalysis.Offset(_iRow + _iSegments, _iCol + _rngSeg.Columns.Count))
            'Puts the calculated Customer Life Time Value
            For iCounter = 0 To _iSegments
                ' Writes _iSegments + 1 values (indices 0 to _iSegments), so _dCustLifeTimeValue
                ' must hold at least that many; rounding keeps three decimals, but the format
                ' shows whole dollars.
                SetCell(rngAnalysis.Offset(_iRow + iCounter + 1, _iCol + _rngSeg.Columns.Count), Math.Round(_dCustLifeTimeValue(iCounter), 3), 10, False, False, 0, False, True, Excel.XlHAlign.xlHAlignCenter, Excel.XlVAlign.xlVAlignCenter, "$#,##0")
            Next
            ' Moves the cursor down by the segment table's row count so the next block starts
            ' below it.
            _iRow = _iRow + _rngSeg.Rows.Count
        End If
        If _bCUST Then
            ' Without the margin block _iRow is still 0, so this sets it to -3 before FormatGrid
            ' runs.
            If Not _bMARG Then _iRow = _iRow - 3
            FormatGrid(rngAnalysis, _dNoOfCustPerSegment, "Number Of Customers Per Segment", "Simulations of number of customers per segment, over " & _iPeriods & " periods.", False, "0")
        End If
        If _bCUST Or _bMARG Then
            ' When only the margin block ran, the cursor steps back one row before the
            ' customer-base block.
            If Not _bCUST Then _iRow = _iRow - 1
            FormatCustBaseLifeTimeValue(rngAnalysis)
        End If
        ' Each retention grid takes its label from _sSegmentList at the same index, so that list
        ' must be at least as long as _aRetentionList.
        For index As Integer = 0 To _aRetentionList.Count - 1
            FormatGrid(rngAnalysis, _aRetentionList(index), "Retention Rate (" & _sSegmentList(index) & ")", "Retention rate of a customer currently in the """ & _sSegmentList(index) & """ segment.", True, "0.00")
        Next
    End Sub
#End Region
End Class
