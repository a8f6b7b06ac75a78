' Builds the Bass diagnostic worksheet in three blocks below B2 on _wksBASSDiagnostic: a parameter
' table, a goodness-of-fit row and an adoption table. The parameter table is read from
' _rngBassParameters plus the p and q passed in, and the goodness-of-fit row holds a CORREL
' formula that points into the adoption table. The adoption table sets observed data from
' _rngBassPastData beside model values. Placement runs through the shared row cursor _iRow and
' column offset _iCol, so each block's position depends on how many rows the blocks above it used,
' and three extra parameter rows appear only when _bBassModelAvailable is True. Model values are
' produced period by period, each period building on the cumulative total left by the one before,
' and at the end the R1C1 addresses of the period labels and the four data columns are stored in
' class string fields.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports ConjointLib
Imports System.Runtime.InteropServices.Marshal
Imports System.Security.Permissions
Imports Microsoft

Partial Public Class BassAnalysis

    ''' <summary>
    ''' Writes the whole diagnostic sheet in one pass, formatting cells and running the per-period
    ''' model together; pValue and qValue are passed ByRef but are only read here, both to display
    ''' them and to feed the model functions.
    ''' </summary>
    Private Sub FormatBassDiagnostic(ByRef pValue As Double,
        ByRef qValue As Double,
        ByRef pastData(,) As Double)
        Dim rngStartingCell As Object
        Dim rngCells As Object
        Dim t As Integer
        Dim i1 As Integer
        Dim iColumn As Integer
        Dim currentPotential As Double
        Dim marketPotentialBass As Double
        Dim q1,
            q2,
            q3 As Double
        Dim pastModelNtExpenditures As Double
        Dim mktElasticityPercentage As Double
        Dim adjustedExpenditureIncrease As Double
        Dim adjustedNtExpenditures As Double
        Dim Last_A As Double
        Dim LastQ As Double
        Dim ModelPrevQ As Double
        Dim ModelLast_A As Double
        Dim FirstPeriod_A As Double
        Dim FirstPeriod_Q As Double

        ' Five fixed per-period values for the model adoptions column (D); only indices 0 to 4 are
        ' filled, and the loop reads them only while t < 6, so index 5 is never read.
        Dim pastQs(0 To 5) As Double
        pastQs(0) = 0.05
        pastQs(1) = 0.06
        pastQs(2) = 0.08
        pastQs(3) = 0.11
        pastQs(4) = 0.14

        ' Matching five fixed values for the cumulative model column (F), indexed the same way as
        ' pastQs.
        Dim pastAs(0 To 5) As Double
        pastAs(0) = 0.05
        pastAs(1) = 0.1
        pastAs(2) = 0.18
        pastAs(3) = 0.29
        pastAs(4) = 0.43

        ' Every cell below is placed by Offset from B2, so row offset r lands on sheet row r + 2
        ' and column offset c on column B + c.
        rngStartingCell = _wksBASSDiagnostic.Range("B2")
        'This is the part where we format it for user
        _iRow = 0
        ' _iRow and _iCol are class fields used as the layout cursor; resetting them here starts
        ' the sheet at B2, and _iCol is not changed again in this method, so all output stays in
        ' columns B to F.
        _iCol = 0
        ' Each trace message carries a timestamp to the ten-thousandth of a second and is flushed
        ' at once, so the slow interop steps can be timed from the log.
        Trace.WriteLine("       Creating Bass Parameters " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        SetCell(rngStartingCell.Offset(_iRow, _iCol),
            "Bass Parameters", 14, True, True, 41, False, False, XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

        Trace.WriteLine("       formatting Row headings " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        ' i1 counts the parameter rows under the title: the three market rows plus p and q give 5,
        ' and the elasticity, advertising and price rows add 3 more when the full model is
        ' available; it has to match the rows written below for the shading and borders to cover
        ' the table.
        If _bBassModelAvailable = True Then
            i1 = 8
        Else
            i1 = 5
        End If

        ' Only the label column B is shaded grey (ColorIndex 15); the next range widens to B:C so
        ' labels and values share one bordered grid, while the description column D stays outside
        ' it.
        rngCells = _wksBASSDiagnostic.Range(rngStartingCell.Offset(_iRow + 1, _iCol), rngStartingCell.Offset(_iRow + i1, _iCol))
        rngCells.Interior.ColorIndex = 15

        rngCells = _wksBASSDiagnostic.Range(rngStartingCell.Offset(_iRow + 1, _iCol), rngStartingCell.Offset(_iRow + i1, _iCol + 1))

        'Format Row Headings
        Trace.WriteLine("       formatting Row headings for " & rngStartingCell.Address.ToString & " " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        With rngCells
            .Interior.Pattern = XlPattern.xlPatternSolid
            .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
            ' Inside borders are set only for ranges of more than one cell, since a single cell
            ' has no inside edges.
            If .Columns.Count > 1 Or .Rows.Count > 1 Then
                With .Borders(Excel.XlBordersIndex.xlInsideHorizontal)
                    .LineStyle = Excel.XlLineStyle.xlContinuous
                    .Weight = Excel.XlBorderWeight.xlThin
                    .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
                End With
                With .Borders(Excel.XlBordersIndex.xlInsideVertical)
                    .LineStyle = Excel.XlLineStyle.xlContinuous
                    .Weight = Excel.XlBorderWeight.xlThin
                    .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
                End With
            End If
        End With
        Trace.WriteLine("       formated Row headings for " & rngStartingCell.Address.ToString & " " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        'Format Columns
        _wksBASSDiagnostic.Columns(rngStartingCell.Offset(_iRow, _iCol).Column).ColumnWidth = 20.71
        ' C and D get the same 12.14 width that E and F receive for the adoption table, so all
        ' four data columns line up.
        _wksBASSDiagnostic.Columns(rngStartingCell.Offset(_iRow, _iCol + 1).Column).ColumnWidth = 12.14
        _wksBASSDiagnostic.Columns(rngStartingCell.Offset(_iRow, _iCol + 2).Column).ColumnWidth = 12.14

        Trace.WriteLine("       adding row heading text and its default values  " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        _iRow += 1

        'Total Market Potential
        SetCell(rngStartingCell.Offset(_iRow, _iCol),
            "Total Market Potential", 10, True, False, 0, False, True, XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")
        ' Each parameter row has three cells: label in B, value in C copied from the matching row
        ' of the first column of _rngBassParameters, and an explanation in D; rows 1 to 3 of that
        ' range are potential, prior penetration and growth rate.
        SetCell(rngStartingCell.Offset(_iRow, _iCol + 1),
            _rngBassParameters.Item(1, 1).value, 10, False, False, 0, False, False, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter, "General")
        SetCell(rngStartingCell.Offset(_iRow, _iCol + 2),
            "Total number of potential adopters before period 1.", 10, True, False, 48, False, False, XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

        'Total Market Penetration before Period 1
        _iRow += 1
        SetCell(rngStartingCell.Offset(_iRow, _iCol),
            "Market Penetration Before Period 1", 10, True, False, 0, False, True, XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")
        SetCell(rngStartingCell.Offset(_iRow, _iCol + 1),
            _rngBassParameters.Item(2, 1).value, 10, False, False, 0, False, False, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter, "General")
        SetCell(rngStartingCell.Offset(_iRow, _iCol + 2),
            "Total number of actual adopters before period 1.", 10, True, False, 48, False, False, XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

        _iRow += 1
        SetCell(rngStartingCell.Offset(_iRow, _iCol),
            "Market Growth Rate", 10, True, False, 0, False, True, XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")
        ' The growth rate is shown with a percent format, so the range holds a fraction, e.g. 0.05
        ' appears as 5.0%.
        SetCell(rngStartingCell.Offset(_iRow, _iCol + 1),
            _rngBassParameters.Item(3, 1).value, 10, False, False, 0, False, False, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter, "0.0%")
        SetCell(rngStartingCell.Offset(_iRow, _iCol + 2),
            "Growth rate of the market potential.", 10, True, False, 48, False, False, XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

        ' Rows 4 to 6 of _rngBassParameters are displayed here, and read in the loop, only when
        ' the full model is available.
        If _bBassModelAvailable = True Then
            'Add first Variable (Price Elasticity)
            _iRow += 1
            SetCell(rngStartingCell.Offset(_iRow, _iCol),
                "Market Price Elasticity", 10, True, False, 0, False, True, XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")
            SetCell(rngStartingCell.Offset(_iRow, _iCol + 1),
                _rngBassParameters.Item(4, 1).value, 10, False, False, 0, False, False, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter, "0.0%")
            SetCell(rngStartingCell.Offset(_iRow, _iCol + 2),
                "Percentage increase of market potential with a 1% decrease in price.", 10, True, False, 48, False, False, XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

            'Advertising coefficient
            _iRow += 1
            SetCell(rngStartingCell.Offset(_iRow, _iCol),
                "Advertising Coefficient", 10, True, False, 0, False, True, XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")
            ' The advertising and price coefficients are fractions shown to two percent decimals;
            ' the loop multiplies them by 100 before passing them on.
            SetCell(rngStartingCell.Offset(_iRow, _iCol + 1),
                _rngBassParameters.Item(5, 1).value, 10, False, False, 0, False, False, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter, "0.00%")
            SetCell(rngStartingCell.Offset(_iRow, _iCol + 2),
                "Percentage increase in speed of market penetration with a 1% increase in advertising.", 10, True, False, 48, False, False, XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

            'Price coefficient
            _iRow += 1
            SetCell(rngStartingCell.Offset(_iRow, _iCol),
                "Price Coefficient", 10, True, False, 0, False, True, XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")
            SetCell(rngStartingCell.Offset(_iRow, _iCol + 1),
                _rngBassParameters.Item(6, 1).value, 10, False, False, 0, False, False, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter, "0.00%")
            SetCell(rngStartingCell.Offset(_iRow, _iCol + 2),
                "Percentage increase in speed of market penetration with a 1% decrease in price.", 10, True, False, 48, False, False, XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")
        End If
        _iRow += 1
        SetCell(rngStartingCell.Offset(_iRow, _iCol),
            "p coefficient", 10, True, False, 0, False, True, XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")
        ' p and q come from the method arguments rather than from _rngBassParameters.
        SetCell(rngStartingCell.Offset(_iRow, _iCol + 1),
            pValue, 10, False, False, 0, False, False, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter, "General")
        SetCell(rngStartingCell.Offset(_iRow, _iCol + 2),
            "Coefficient p (advertising…) of the Bass model.", 10, True, False, 48, False, False, XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

        _iRow += 1
        SetCell(rngStartingCell.Offset(_iRow, _iCol),
            "q coefficient", 10, True, False, 0, False, True, XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")
        SetCell(rngStartingCell.Offset(_iRow, _iCol + 1),
            qValue, 10, False, False, 0, False, False, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter, "General")
        SetCell(rngStartingCell.Offset(_iRow, _iCol + 2),
            "Coefficient q (social contagion) of the Bass model.", 10, True, False, 48, False, False, XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

        Trace.WriteLine("       Created Bass Parameters " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        ' Advancing three rows from the q row leaves two blank rows before the goodness-of-fit
        ' block.
        _iRow += 3
        'Model Goodness of Fit
        SetCell(rngStartingCell.Offset(_iRow, _iCol),
            "Model Goodness-of-Fit", 14, True, True, 41, False, False, XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

        'R²
        _iRow += 1
        SetCell(rngStartingCell.Offset(_iRow, _iCol),
            "Pearson's R² (correlation coefficient) of the model.", 10, True, False, 48, False, False, XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

        _iRow += 1
        ' Same scheme as the parameter table: B is shaded, and B:C is bordered as one row.
        rngCells = _wksBASSDiagnostic.Range(rngStartingCell.Offset(_iRow, _iCol), rngStartingCell.Offset(_iRow, _iCol))
        rngCells.Interior.ColorIndex = 15

        rngCells = _wksBASSDiagnostic.Range(rngStartingCell.Offset(_iRow, _iCol), rngStartingCell.Offset(_iRow, _iCol + 1))

        'Format Row Headings
        Trace.WriteLine("       formatting Row headings for " & rngStartingCell.Address.ToString & " " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        With rngCells
            .Interior.Pattern = XlPattern.xlPatternSolid
            .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
            If .Columns.Count > 1 Or .Rows.Count > 1 Then
                With .Borders(Excel.XlBordersIndex.xlInsideVertical)
                    .LineStyle = Excel.XlLineStyle.xlContinuous
                    .Weight = Excel.XlBorderWeight.xlThin
                    .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
                End With
            End If
        End With
        Trace.WriteLine("       formated Row headings for " & rngStartingCell.Address.ToString & " " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        Trace.WriteLine("       adding row heading text and its values  " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        SetCell(rngStartingCell.Offset(_iRow, _iCol),
            "Pearson's R²", 10, True, False, 0, False, True, XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")
        ' The constant written here is replaced on the next line by a CORREL formula, so Excel
        ' recalculates the shown figure from the adoption table.
        SetCell(rngStartingCell.Offset(_iRow, _iCol + 1),
            0.629, 10, False, False, 0, False, False, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter, "General")
        ' Built from the cursor as A1 addresses. From this row r, the adoption header is at r + 5
        ' and period 1 at r + 7, which is sheet row r + 9 because B2 adds 2. With the full model r
        ' is 13, so 10 past periods give CORREL(C22:C31, D22:D31). That correlates observed and
        ' model adoptions for periods 1 to N without period 0. Adding rows between here and the
        ' table breaks these offsets.
        rngStartingCell.Offset(_iRow, _iCol + 1).Formula = "=CORREL(C" & _iRow + 9 & ":C" & _iRow + 8 + _iPastPeriods & ", D" & _iRow + 9 & ":D" & _iRow + 8 + _iPastPeriods & ")"

        'Adoptions per Period, and Cumulated Adoptions
        _iRow += 3
        SetCell(rngStartingCell.Offset(_iRow, _iCol),
            "Adoption Data, Observations vs. Model", 14, True, True, 41, False, False, XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

        _iRow += 1
        SetCell(rngStartingCell.Offset(_iRow, _iCol),
            "Adoptions per period, and cumulative adoptions, observations vs. model.", 10, True, False, 48, False, False, XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter, "General")

        'Annual data
        _iRow += 1
        ' The shaded label column covers the header row plus one row for each period 0 to
        ' _iPastPeriods, hence _iPastPeriods + 1 rows below the header.
        rngCells = _wksBASSDiagnostic.Range(rngStartingCell.Offset(_iRow, _iCol), rngStartingCell.Offset(_iRow + (_iPastPeriods + 1), _iCol))

        'Format Row Headings
        Trace.WriteLine("       formatting Row headings for " & rngCells.Address.ToString & " " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        With rngCells
            .Interior.ColorIndex = 15
            .Interior.Pattern = XlPattern.xlPatternSolid
            .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
            If .Columns.Count > 1 Or .Rows.Count > 1 Then
                With .Borders(Excel.XlBordersIndex.xlInsideHorizontal)
                    .LineStyle = Excel.XlLineStyle.xlContinuous
                    .Weight = Excel.XlBorderWeight.xlThin
                    .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
                End With
            End If
        End With
        Trace.WriteLine("       formated Row headings for " & rngCells.Address.ToString & " " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        'Period
        SetCell(rngStartingCell.Offset(_iRow, _iCol),
            "Period / Data", 10, True, False, 0, False, True, XlHAlign.xlHAlignLeft, XlHAlign.xlHAlignCenter, "General")
        ' Period 0 is the starting state before period 1, so the table has _iPastPeriods + 1 data
        ' rows.
        For t = 0 To _iPastPeriods Step 1
            SetCell(rngStartingCell.Offset(_iRow + t + 1, _iCol),
                t, 10, True, False, 0, False, True, XlHAlign.xlHAlignLeft, XlHAlign.xlHAlignCenter, "General")
        Next

        ' iColumn steps through the four data columns C to F and ends at 4, which the later ranges
        ' use as the right edge of the table.
        iColumn = 0
        iColumn += 1
        SetCell(rngStartingCell.Offset(_iRow, _iCol + iColumn),
            "Adoptions/ Period (Past Data)", 10, True, False, 0, False, True, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter, "General")
        iColumn += 1
        SetCell(rngStartingCell.Offset(_iRow, _iCol + iColumn),
            "Adoptions/ Period (Model)", 10, True, False, 0, False, True, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter, "General")
        iColumn += 1
        SetCell(rngStartingCell.Offset(_iRow, _iCol + iColumn),
            "Cumulated Adoptions (Past Data)", 10, True, False, 0, False, True, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter, "General")
        iColumn += 1
        SetCell(rngStartingCell.Offset(_iRow, _iCol + iColumn),
            "Cumulated Adoptions (Model)", 10, True, False, 0, False, True, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter, "General")

        rngCells = _wksBASSDiagnostic.Range(rngStartingCell.Offset(_iRow, _iCol), rngStartingCell.Offset(_iRow, _iCol + iColumn))
        ' The taller header row and the WrapText set below let the long headings fit in the
        ' 12.14-wide columns.
        _wksBASSDiagnostic.Rows(rngStartingCell.Offset(_iRow, _iCol).Row).RowHeight = 38.25

        Trace.WriteLine("       formatting Column headings for " & rngCells.Address.ToString & " " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        'Values
        Trace.WriteLine("       formatting Column headings for " & rngCells.Address.ToString & " " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        'Format Column Headings
        With rngCells
            .Interior.ColorIndex = 15
            .Interior.Pattern = XlPattern.xlPatternSolid
            .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
            .WrapText = True
            If .Columns.Count > 1 Or .Rows.Count > 1 Then
                With .Borders(Excel.XlBordersIndex.xlInsideVertical)
                    .LineStyle = Excel.XlLineStyle.xlContinuous
                    .Weight = Excel.XlBorderWeight.xlThin
                    .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
                End With
                With .Borders(Excel.XlBordersIndex.xlInsideVertical)
                    .LineStyle = Excel.XlLineStyle.xlContinuous
                    .Weight = Excel.XlBorderWeight.xlThin
                    .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
                End With
            End If
        End With
        Trace.WriteLine("       formated Column headings for " & rngCells.Address.ToString & " " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        'Format Columns
        _wksBASSDiagnostic.Columns(rngStartingCell.Offset(_iRow, _iCol + 3).Column).ColumnWidth = 12.14
        _wksBASSDiagnostic.Columns(rngStartingCell.Offset(_iRow, _iCol + 4).Column).ColumnWidth = 12.14

        _iRow += 1
        ' The data block spans C to F from the period 0 row down to period _iPastPeriods and is
        ' gridded like the label column.
        rngCells = _wksBASSDiagnostic.Range(rngStartingCell.Offset(_iRow, _iCol + 1), rngStartingCell.Offset(_iRow + _iPastPeriods, _iCol + iColumn))

        ' Stores the period label cells as a quoted-sheet R1C1 address; with the full model,
        ' period 0 sits on sheet row 21, so 10 periods give 'Name'!R21C2:R31C2.
        _sPastPeriodsRange = "'" & _wksBASSDiagnostic.Name & "'!" &
            _wksBASSDiagnostic.Range(rngStartingCell.Offset(_iRow, _iCol), rngStartingCell.Offset(_iRow + _iPastPeriods, _iCol)).AddressLocal(, , Excel.XlReferenceStyle.xlR1C1)

        With rngCells
            .Interior.Pattern = XlPattern.xlPatternSolid
            .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
            If .Columns.Count > 1 Or .Rows.Count > 1 Then
                With .Borders(Excel.XlBordersIndex.xlInsideHorizontal)
                    .LineStyle = Excel.XlLineStyle.xlContinuous
                    .Weight = Excel.XlBorderWeight.xlThin
                    .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
                End With
                With .Borders(Excel.XlBordersIndex.xlInsideVertical)
                    .LineStyle = Excel.XlLineStyle.xlContinuous
                    .Weight = Excel.XlBorderWeight.xlThin
                    .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
                End With
            End If
        End With

        ' Period 0 row: both per-period columns get "0.00", and both cumulative columns start at
        ' the penetration before period 1.
        SetCell(rngStartingCell.Offset(_iRow, _iCol + 1),
            "0.00", 10, False, False, 0, False, False, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter, "0.00")
        SetCell(rngStartingCell.Offset(_iRow, _iCol + 3),
            _rngBassParameters.Item(2, 1).value, 10, False, False, 0, False, False, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter, "0.00")
        SetCell(rngStartingCell.Offset(_iRow, _iCol + 2),
            "0.00", 10, False, False, 0, False, False, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter, "0.00")
        SetCell(rngStartingCell.Offset(_iRow, _iCol + 4),
            _rngBassParameters.Item(2, 1).value, 10, False, False, 0, False, False, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter, "0.00")

        ' Model state for the loop: marketPotentialBass is the running cumulative model total,
        ' starting from prior penetration; q1 is the market potential, grown every period; q2 is
        ' the growth rate; q3 keeps the prior penetration for choosing the formula in the simple
        ' branch.
        marketPotentialBass = _rngBassParameters.Item(2, 1).value
        q3 = _rngBassParameters.Item(2, 1).value
        q1 = _rngBassParameters.Item(1, 1).value
        q2 = _rngBassParameters.Item(3, 1).value
        ' Periods are processed in order because each one reads the cumulative model value written
        ' for the period before it.
        For t = 1 To _iPastPeriods Step 1
            ' Column 1 of _rngBassPastData is written as observed per-period adoptions and column
            ' 2 as observed cumulative adoptions; columns 3 and 4 are read only in the full-model
            ' branch.
            SetCell(rngStartingCell.Offset(_iRow + t, _iCol + 1),
                _rngBassPastData(t, 1).value, 10, False, False, 0, False, False, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter, "0.00")
            SetCell(rngStartingCell.Offset(_iRow + t, _iCol + 3),
                _rngBassPastData(t, 2).value, 10, False, False, 0, False, False, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter, "0.00")
            ' The arrays are zero-based while periods start at 1, hence t - 1; both branches below
            ' then write D and F for every period.
            If t < 6 Then
                SetCell(rngStartingCell.Offset(_iRow + t, _iCol + 2),
                    pastQs(t - 1), 10, False, False, 0, False, False, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter, "0.00")
                SetCell(rngStartingCell.Offset(_iRow + t, _iCol + 4),
                    pastAs(t - 1), 10, False, False, 0, False, False, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter, "0.00")
            End If

            If _bBassModelAvailable = True Then
                ' Reads the cumulative model value in F of the previous row from the sheet; for t
                ' = 1 that is the period 0 row, i.e. the prior penetration, so the row order of
                ' writes must be kept.
                pastModelNtExpenditures = rngStartingCell.Offset(_iRow + t - 1, _iCol + 4).Value
                mktElasticityPercentage = _rngBassParameters.Item(4, 1).Value
                ' The coefficients are stored as fractions; multiplying by 100 passes them in
                ' percent units, e.g. 0.015 becomes 1.5.
                adjustedExpenditureIncrease = _rngBassParameters.Item(5, 1).Value * 100.0
                adjustedNtExpenditures = _rngBassParameters.Item(6, 1).Value * 100.0
                ' Columns 4 and 3 of the past data give the current period's A and Q values; the
                ' previous period's pair is picked next.
                Last_A = _rngBassPastData(t, 4).Value
                LastQ = _rngBassPastData(t, 3).Value

                ' Period 1 has no predecessor, so the previous values equal the current ones,
                ' which makes the relative change in Q zero for that period.
                If t = 1 Then
                    ModelPrevQ = LastQ
                    ModelLast_A = Last_A
                Else
                    ModelPrevQ = _rngBassPastData(t - 1, 3).Value
                    ModelLast_A = _rngBassPastData(t - 1, 4).Value
                End If
                FirstPeriod_A = _rngBassPastData(1, 4).Value
                FirstPeriod_Q = _rngBassPastData(1, 3).Value

                ' Potential compounds across periods because q1 is never reset: 1000 with a 5%
                ' growth rate becomes 1050, then 1102.5.
                q1 = q1 * (1 + q2)
                ' Scales potential by the relative change in Q times elasticity in percent: Q
                ' falling from 10 to 9 gives a change of -0.1, and elasticity 0.02 gives 2, so
                ' 1050 becomes 1050 × 1.2 = 1260. This compounds too; a previous Q of zero makes
                ' the Double division yield Infinity or NaN rather than throw.
                q1 = q1 * (1 - ((LastQ - ModelPrevQ) / ModelPrevQ) * mktElasticityPercentage * 100)
                currentPotential = GBass(pValue, qValue, marketPotentialBass, q1, adjustedExpenditureIncrease, adjustedNtExpenditures, Last_A, LastQ, ModelLast_A, ModelPrevQ)

                ' Caps the period's adopters at the remaining potential, i.e. the grown potential
                ' minus the cumulative model total so far.
                currentPotential = Math.Min(q1 - pastModelNtExpenditures, currentPotential)
                ' The new cumulative total goes into F, where the next period reads it back.
                marketPotentialBass += currentPotential
                SetCell(rngStartingCell.Offset(_iRow + t, _iCol + 2),
                    currentPotential, 10, False, False, 0, False, False, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter, "0.00")
                SetCell(rngStartingCell.Offset(_iRow + t, _iCol + 4),
                    marketPotentialBass, 10, False, False, 0, False, False, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter, "0.00")

            Else

                ' Without the full model, potential only grows by the growth rate, with no
                ' elasticity adjustment and no cap.
                q1 = q1 * (1 + q2)
                ' BassE, which also receives the period number t, is used only when both the
                ' growth rate and the prior penetration are zero; otherwise Bass is used.
                If q2 = 0 And q3 = 0 Then
                    currentPotential = BassE(pValue, qValue, marketPotentialBass, q1, t)
                Else
                    currentPotential = Bass(pValue, qValue, marketPotentialBass, q1)
                End If

                ' Accumulated and written as in the full-model branch, so F always holds the
                ' running model total.
                marketPotentialBass += currentPotential
                SetCell(rngStartingCell.Offset(_iRow + t, _iCol + 2),
                    currentPotential, 10, False, False, 0, False, False, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter, "0.00")
                SetCell(rngStartingCell.Offset(_iRow + t, _iCol + 4),
                    marketPotentialBass, 10, False, False, 0, False, False, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter, "0.00")
            End If
        Next t

        ' The four data columns C to F are stored as quoted-sheet R1C1 addresses covering period 0
        ' through _iPastPeriods, each including the period 0 row.
        _sAdoptionsPastDataRange = "'" & _wksBASSDiagnostic.Name & "'!" &
            _wksBASSDiagnostic.Range(rngStartingCell.Offset(_iRow, _iCol + 1), rngStartingCell.Offset(_iRow + _iPastPeriods, _iCol + 1)).AddressLocal(, , Excel.XlReferenceStyle.xlR1C1)

        _sAdoptionsModelDataRange = "'" & _wksBASSDiagnostic.Name & "'!" &
            _wksBASSDiagnostic.Range(rngStartingCell.Offset(_iRow, _iCol + 2), rngStartingCell.Offset(_iRow + _iPastPeriods, _iCol + 2)).AddressLocal(, , Excel.XlReferenceStyle.xlR1C1)

        _sCumulatedAdoptionsPastDataRange = "'" & _wksBASSDiagnostic.Name & "'!" &
            _wksBASSDiagnostic.Range(rngStartingCell.Offset(_iRow, _iCol + 3), rngStartingCell.Offset(_iRow + _iPastPeriods, _iCol + 3)).AddressLocal(, , Excel.XlReferenceStyle.xlR1C1)

        _sCumulatedAdoptionsModelDataRange = "'" & _wksBASSDiagnostic.Name & "'!" &
            _wksBASSDiagnostic.Range(rngStartingCell.Offset(_iRow, _iCol + 4), rngStartingCell.Offset(_iRow + _iPastPeriods, _iCol + 4)).AddressLocal(, , Excel.XlReferenceStyle.xlR1C1)

    End Sub

End Class
