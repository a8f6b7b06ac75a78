Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.Office.Interop.Excel
Imports ME4XL.E4XL
Imports System.Math

Partial Public Class CLVAnalysis

    'Private variables 

    Private _ChartRngNoOfCustPerSeg As Object
    Private _ChartRngCustBaseLifetimeValue As Object


    ''' <summary>
    ''' Lays out one table starting three rows below _iRow: title, description, a header row of
    ''' periods, segment labels, then Data. It relies on _iRow, _iCol, _iSegments and _iPeriods
    ''' already being set, and it moves _iRow down so the next table goes below this one.
    ''' </summary>
    Private Sub FormatGrid(ByVal Rng As Excel.Range, ByVal Data(,) As Double, ByVal Title As String, ByVal Description As String, ByVal AddNAFor0 As Boolean, ByVal NumberFormat As String)
        ' The upper bound _iPeriods gives _iPeriods+1 slots. That is room for "N" plus
        ' N+1..N+_iPeriods when the extra column is used.
        Dim PeriodText(_iPeriods) As String
        Dim i As Integer
        Dim StartPer, iRC As Integer
        Dim TempRng As Excel.Range
        Dim DataRng As Excel.Range

        StartPer = 0
        ' The extra "N" column appears only in transactional mode with AddNAFor0. It moves every
        ' period header one column right. For example, with 3 periods the headers are N, N+1, N+2,
        ' N+3 instead of N+1, N+2, N+3.
        If SelCLVPref.ModelMode = CLVPreferences.customerMode.Transactional And AddNAFor0 Then
            PeriodText(0) = "N"
            StartPer = 1
        End If

        'Create the title
        _iRow = _iRow + 3
        SetCell(Rng.Offset(_iRow, _iCol), Title, 14, True, True, 41, False, False, XlHAlign.xlHAlignGeneral, XlVAlign.xlVAlignCenter, "General")
        _iRow = _iRow + 1
        SetCell(Rng.Offset(_iRow, _iCol), Description, 10, True, False, 48, False, False, XlHAlign.xlHAlignGeneral, XlVAlign.xlVAlignCenter, "General")
        'Set segment (label column) width

        '*** Add the segments and periods to the worksheet
        _wksAnalysis.Columns(Rng.Column).ColumnWidth = 20
        _iRow = _iRow + 1
        SetCell(Rng.Offset(_iRow, _iCol), "Segments / Periods", 10, True, False, 0, False, True, XlHAlign.xlHAlignGeneral, XlVAlign.xlVAlignCenter, "General")
        'Put a box around the segments
        'This code is put here as this is the first bit of code which works on the exact range instead Of using offsets
        Trace.WriteLine("       formatting Row headings " + Now.ToString("H:mm:ss:ffff")) : Trace.Flush()
        ' The label block covers the header row plus _iSegments+1 rows below it.
        TempRng = _wksAnalysis.Range(Rng.Offset(_iRow, _iCol), Rng.Offset(_iRow + _iSegments + 1, _iCol))
        Trace.WriteLine("       formatting Row headings for " + TempRng.Address(ReferenceStyle:=XlReferenceStyle.xlA1).ToString + " " + Now.ToString("H:mm:ss:ffff")) : Trace.Flush()
        With TempRng
            With .Interior
                .ColorIndex = 15
                .Pattern = XlPattern.xlPatternSolid
            End With
            'Box around the selection
            .BorderAround(LineStyle:=XlLineStyle.xlContinuous, Weight:=XlBorderWeight.xlThin, ColorIndex:=XlColorIndex.xlColorIndexAutomatic)
            'inside the selection
            If .Columns.Count > 1 Or .Rows.Count > 1 Then
                ' Inside borders only apply when the range has more than one cell.
                With .Borders(XlBordersIndex.xlInsideHorizontal)
                    .LineStyle = XlLineStyle.xlContinuous
                    .Weight = XlBorderWeight.xlThin
                    .ColorIndex = XlColorIndex.xlColorIndexAutomatic
                End With
            End If
        End With
        Trace.WriteLine("       formated Row headings for " + TempRng.Address(ReferenceStyle:=XlReferenceStyle.xlA1).ToString + " " + Now.ToString("H:mm:ss:ffff")) : Trace.Flush()
        'Set Segments and Periods descriptors
        Trace.WriteLine("       adding row heading text  " + Now.ToString("H:mm:ss:ffff")) : Trace.Flush()
        'Add the first column
        Call AddSegmentsText(_wksAnalysis, Rng, False)

        'Add the header row
        TempRng = _wksAnalysis.Range(Rng.Offset(_iRow, _iCol), Rng.Offset(_iRow, _iCol + _iPeriods + StartPer))
        Trace.WriteLine("       formatting Column headings for " + TempRng.Address(ReferenceStyle:=XlReferenceStyle.xlA1).ToString + " " + Now.ToString("H:mm:ss:ffff")) : Trace.Flush()
        With TempRng
            'add a background to the column heading range
            With .Interior
                .ColorIndex = 15
                .Pattern = XlPattern.xlPatternSolid
            End With
            'Box around the selection
            .BorderAround(LineStyle:=XlLineStyle.xlContinuous, Weight:=XlBorderWeight.xlThin, ColorIndex:=XlColorIndex.xlColorIndexAutomatic)
            'inside the selection
            If .Columns.Count > 1 Or .Rows.Count > 1 Then
                With .Borders(XlBordersIndex.xlInsideVertical)
                    .LineStyle = XlLineStyle.xlContinuous
                    .Weight = XlBorderWeight.xlThin
                    .ColorIndex = XlColorIndex.xlColorIndexAutomatic
                End With
            End If
        End With
        Trace.WriteLine("       formated Column headings for " + TempRng.Address(ReferenceStyle:=XlReferenceStyle.xlA1).ToString + " " + Now.ToString("H:mm:ss:ffff")) : Trace.Flush()
        Trace.WriteLine("       adding Column headings text " + Now.ToString("H:mm:ss:ffff")) : Trace.Flush()
        ' Period headers start one column right of the label column.
        DataRng = _wksAnalysis.Range(Rng.Offset(_iRow, _iCol + 1), Rng.Offset(_iRow, _iCol + _iPeriods + StartPer))
        With DataRng
            'Create an array of periods (as text)
            For i = StartPer To _iPeriods - 1 + StartPer
                ' With StartPer = 1 the loop fills slots 1.._iPeriods, because slot 0 already
                ' holds "N". With StartPer = 0 it fills 0.._iPeriods-1 and the last slot stays
                ' empty.
                PeriodText(i) = "N+" & i + 1 - StartPer
            Next

            'First add the column
            .WrapText = True
            .Font.Bold = True
            .HorizontalAlignment = XlHAlign.xlHAlignCenter
            .VerticalAlignment = XlVAlign.xlVAlignCenter
            ' A one-dimensional array fills the row left to right. When StartPer is 0 the range
            ' has one cell fewer than the array, so the unused last slot is not written.
            .Value = PeriodText
        End With
        Trace.WriteLine("       added Column headings text " + Now.ToString("H:mm:ss:ffff")) : Trace.Flush()
        'Remember the range for making charts
        If Title = "Number Of Customers Per Segment" And AddNAFor0 = False Then _ChartRngNoOfCustPerSeg = _wksAnalysis.Range(Rng.Offset(_iRow, _iCol), Rng.Offset(_iRow + _iSegments, _iCol + _iPeriods))

        'Add the number formatting
        FormatDataArea(_wksAnalysis.Range(Rng.Offset(_iRow + 1, _iCol + 1), Rng.Offset(_iRow + _iSegments + 1, _iCol + _iPeriods + StartPer)))

        'Add the data
        DataRng = _wksAnalysis.Range(Rng.Offset(_iRow + 1, _iCol + 1), Rng.Offset(_iRow + 1 + Data.GetUpperBound(0), _iCol + 1 + Data.GetUpperBound(1)))
        ' The data block is sized from Data's own bounds, not from _iSegments/_iPeriods. Its first
        ' column sits under "N" when that column is present.
        With DataRng
            .Value = Data
            .HorizontalAlignment = XlHAlign.xlHAlignCenter
            .VerticalAlignment = XlVAlign.xlVAlignCenter
            .NumberFormat = NumberFormat

            'Handle the representation of 0 as n/a
            For iRC = 0 To Data.GetUpperBound(0)
                ' Only the first data column is tested. A zero there is overwritten with a grey
                ' "n/a". This must run after the bulk .Value write, or the write would replace it.
                If AddNAFor0 = True AndAlso Data(iRC, 0) = 0.0 Then
                    SetCell(Rng.Offset(_iRow + iRC + 1, _iCol + 1), "n/a", 10, False, False, 0, False, True, XlHAlign.xlHAlignCenter, XlVAlign.xlVAlignCenter, "General")
                    Rng.Offset(_iRow + iRC + 1, _iCol + 1).Interior.ColorIndex = 15
                End If
            Next iRC
        End With

        'Update the row counter (as you have to be put another table below the one created)
        _iRow = _iRow + Data.GetUpperBound(0)
    End Sub

    ''' <summary>
    ''' Lays out the lifetime-value table four rows below _iRow. It has six labelled rows (gross
    ''' margins, marketing costs, net margins, discount factor, discounted net margins, cumulated)
    ''' by _iPeriods columns. _dCustBaseLifetimeValue row i is written to label row i+1, so its
    ''' first dimension is expected in that order.
    ''' </summary>
    Private Sub FormatCustBaseLifeTimeValue(ByVal Rng As Excel.Range)
        Dim rngTmp As Excel.Range
        Dim i, iii As Integer

        'activate the range
        Rng.Activate()

        '*** Add header ***
        _iRow = _iRow + 4
        SetCell(Rng.Offset(_iRow, _iCol), "Customer Base's Lifetime Value", 14, True, True, 41, False, False, XlHAlign.xlHAlignGeneral, XlVAlign.xlVAlignCenter, "General")

        'Add the description
        _iRow = _iRow + 1
        ' _iDiscFactor is shown as a percent. For example, 10 reads "discount rate 10%".
        SetCell(Rng.Offset(_iRow, _iCol), "Customer base's lifetime value (discount rate " & _iDiscFactor & "%) and discounted net margins, over " & _iPeriods & " periods.", 10, True, False, 48, False, False, XlHAlign.xlHAlignGeneral, XlVAlign.xlVAlignCenter, "General")

        'Set segment (label column) width
        _wksAnalysis.Columns(Rng.Column).ColumnWidth = 20

        'make the row height of the header for segments
        _iRow = _iRow + 1
        ' The header row is made taller than the value rows.
        Rng.Offset(_iRow, _iCol).RowHeight = 25.5

        'Bug CLV-4 Put descriptors in text form and don't repeat for every value object
        SetCell(Rng.Offset(_iRow, _iCol), "Margins and costs / Periods", 10, True, False, 0, False, False, XlHAlign.xlHAlignGeneral, XlVAlign.xlVAlignCenter, "General")
        'Set Segments and Periods descriptors
        Trace.WriteLine("       formatting Row headings " + Now.ToString("H:mm:ss:ffff")) : Trace.Flush()
        'Add the segments and periods to the worksheet
        rngTmp = _wksAnalysis.Range(Rng.Offset(_iRow, _iCol), Rng.Offset(_iRow + 6, _iCol))
        ' This box covers the header row and the six label rows below it.
        Trace.WriteLine("       formatting Row headings for " + rngTmp.Address(ReferenceStyle:=XlReferenceStyle.xlA1).ToString + " " + Now.ToString("H:mm:ss:ffff")) : Trace.Flush()
        With rngTmp
            With .Interior
                .ColorIndex = 15
                .Pattern = XlPattern.xlPatternSolid
            End With
            'Box around the selection
            .BorderAround(LineStyle:=XlLineStyle.xlContinuous, Weight:=XlBorderWeight.xlThin, ColorIndex:=XlColorIndex.xlColorIndexAutomatic)
            'inside the selection
            If .Columns.Count > 1 Or .Rows.Count > 1 Then
                With .Borders(XlBordersIndex.xlInsideHorizontal)
                    .LineStyle = XlLineStyle.xlContinuous
                    .Weight = XlBorderWeight.xlThin
                    .ColorIndex = XlColorIndex.xlColorIndexAutomatic
                End With
            End If
        End With
        Trace.WriteLine("       formated Row headings for " + rngTmp.Address(ReferenceStyle:=XlReferenceStyle.xlA1).ToString + " " + Now.ToString("H:mm:ss:ffff")) : Trace.Flush()

        Trace.WriteLine("       adding row heading text  " + Now.ToString("H:mm:ss:ffff")) : Trace.Flush()
        Call SetCell(Rng.Offset(_iRow + 1, _iCol), "Gross margins", 10, False, False, 0, False, False, XlHAlign.xlHAlignGeneral, XlVAlign.xlVAlignCenter, "General") 'GM
        Call SetCell(Rng.Offset(_iRow + 2, _iCol), "Marketing costs", 10, False, False, 0, False, False, XlHAlign.xlHAlignGeneral, XlVAlign.xlVAlignCenter, "General") 'Marketing costs
        Call SetCell(Rng.Offset(_iRow + 3, _iCol), "Net margins", 10, False, False, 0, False, False, XlHAlign.xlHAlignGeneral, XlVAlign.xlVAlignCenter, "General") 'NM
        Call SetCell(Rng.Offset(_iRow + 4, _iCol), "Discount factor (" & _iDiscFactor & "%)", 10, False, False, 0, False, False, XlHAlign.xlHAlignGeneral, XlVAlign.xlVAlignCenter, "General") 'Discount factor (Disc%)
        Call SetCell(Rng.Offset(_iRow + 5, _iCol), "Discounted net margins", 10, False, False, 0, False, False, XlHAlign.xlHAlignGeneral, XlVAlign.xlVAlignCenter, "General") 'Discounted NM
        Call SetCell(Rng.Offset(_iRow + 6, _iCol), "Discounted net margins (cumulated)", 10, False, False, 0, False, False, XlHAlign.xlHAlignGeneral, XlVAlign.xlVAlignCenter, "General") 'Sum NM

        'Add the future
        '  Periods                   1       2       3
        'Gross (Variable) Margins     xx      xx      xx
        'Marketing costs              xx      xx      xx
        'Variable Net Contribution    xx      xx      xx
        'Discount factor             1/d/(1+N)^n index

        'Add the header row
        rngTmp = _wksAnalysis.Range(Rng.Offset(_iRow, _iCol), Rng.Offset(_iRow, _iCol + _iPeriods))
        Trace.WriteLine("       formatting Column headings for " + rngTmp.Address(ReferenceStyle:=XlReferenceStyle.xlA1).ToString + " " + Now.ToString("H:mm:ss:ffff")) : Trace.Flush()
        With rngTmp
            'add a background to the column heading range
            With .Interior
                .ColorIndex = 15
                .Pattern = XlPattern.xlPatternSolid
            End With
            'Box around the selection
            .BorderAround(LineStyle:=XlLineStyle.xlContinuous, Weight:=XlBorderWeight.xlThin, ColorIndex:=XlColorIndex.xlColorIndexAutomatic)
            'inside the selection
            If .Columns.Count > 1 Or .Rows.Count > 1 Then
                With .Borders(XlBordersIndex.xlInsideVertical)
                    .LineStyle = XlLineStyle.xlContinuous
                    .Weight = XlBorderWeight.xlThin
                    .ColorIndex = XlColorIndex.xlColorIndexAutomatic
                End With
            End If
        End With
        Trace.WriteLine("       formated Column headings for " + rngTmp.Address(ReferenceStyle:=XlReferenceStyle.xlA1).ToString + " " + Now.ToString("H:mm:ss:ffff")) : Trace.Flush()
        Trace.WriteLine("       adding Column headings text " + Now.ToString("H:mm:ss:ffff")) : Trace.Flush()
        ' Period headers are written one cell at a time here, and each period column is narrowed
        ' to width 10. The label column stays at 20.
        For i = 0 To _iPeriods - 1
            'Make the column thinner
            _wksAnalysis.Columns(Rng.Offset(_iRow, _iCol + i + 1).Column).ColumnWidth = 10
            SetCell(Rng.Offset(_iRow, _iCol + i + 1), "N+" & i + 1, 10, True, False, 0, False, True, XlHAlign.xlHAlignCenter, XlVAlign.xlVAlignCenter, "General")
        Next
        Trace.WriteLine("       added Column headings text " + Now.ToString("H:mm:ss:ffff")) : Trace.Flush()
        ' The chart range covers the header row and the first three value rows: gross margins,
        ' marketing costs and net margins.
        _ChartRngCustBaseLifetimeValue = _wksAnalysis.Range(Rng.Offset(_iRow, _iCol), Rng.Offset(_iRow + 3, _iCol + _iPeriods))
        'Add the number formatting, currency
        FormatDataArea(_wksAnalysis.Range(Rng.Offset(_iRow + 1, _iCol), Rng.Offset(_iRow + 6, _iCol + _iPeriods)))

        'Add the data
        For iii = 0 To _dCustBaseLifetimeValue.GetUpperBound(1)
            ' i selects the label row and iii the period column. The cell goes at row offset i+1
            ' and column offset iii+1.
            For i = 0 To _dCustBaseLifetimeValue.GetUpperBound(0)
                'Add the Value data
                If i = 3 Then
                    ' Row 3 is the discount factor, a ratio, so it gets two decimals. All other
                    ' rows are currency.
                    SetCell(Rng.Offset(_iRow + i + 1, _iCol + iii + 1), _dCustBaseLifetimeValue(i, iii), 10, False, False, 0, False, True, XlHAlign.xlHAlignCenter, XlVAlign.xlVAlignCenter, "0.00")
                Else
                    SetCell(Rng.Offset(_iRow + i + 1, _iCol + iii + 1), _dCustBaseLifetimeValue(i, iii), 10, False, False, 0, False, True, XlHAlign.xlHAlignCenter, XlVAlign.xlVAlignCenter, "$#,##0")
                End If

            Next
        Next
        ' This advances past the value rows. With six rows, _iRow ends on the cumulated row.
        _iRow = _iRow + _dCustBaseLifetimeValue.GetLength(0)

    End Sub   'Format

End Class
