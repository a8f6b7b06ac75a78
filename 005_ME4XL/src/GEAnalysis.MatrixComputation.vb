' Builds the bubble charts of the GE analysis from ratings, weights and market sizes held in the
' workbook. StartComputing reads five range addresses stored beside labels on the hidden sheet.
' For each column of horizontal weights it writes a five-row block of scores below the
' market-sizes label, then turns that block into a bubble chart on its own chart sheet. The class
' fields rngMemory, iRowH and iColH carry the block's anchor and cursor between passes, so each
' block is placed relative to the last. The wb, wbOrig and xlApp objects must already point at the
' open workbook and Excel instance before it is called.
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop

Partial Public Class GEAnalysis

    ''' <summary>
    ''' Runs the full build. bDemo turns on a licensing check that compares a hash of the horizontal
    ''' ratings with the one saved for the original workbook and stops on a mismatch.
    ''' </summary>
    Private Sub StartComputing(ByVal bDemo As Boolean)
        Dim sAddress As String
        Dim brnLastWasVertical As Boolean = False
        Dim y As Double, x As Double
        Dim hiddenWS As Object
        Dim N As Integer, H As Integer, I As Integer, J As Integer, K As Integer
        Dim ws As Object
        Dim rngM As Object
        Dim rngHorizWeight As Object
        Dim rngMrktSzs As Object
        Dim rngP As Object
        Dim rngVertWeight As Object
        Dim vIndices() As String
        Dim sRangeText As String
        Dim valSave As Double, valCalc As Double
        Dim hIndices() As String
        Dim chrt As Object
        Dim vAxisLabels(,) As Double
        Dim csv As String, hashval As String
        Dim testName As Boolean
        Dim sFormula As String
        Dim seCurrent As Excel.Series
        Dim NewWorksheetName As String

        hiddenWS = wb.Worksheets(HiddenSheetName)
        ' Screen updating stays off while cells and charts are written, and is restored after the
        ' chart loop.
        xlApp.ScreenUpdating = False
        ' Each label cell on the hidden sheet has the address of its data range in the next cell
        ' to the right. Apostrophes are removed before the text is resolved, so 'Sheet 1'!A1
        ' becomes Sheet 1!A1.
        sRangeText = hiddenWS.Cells.Find(HorizontalRatings).Offset(0, 1).Value
        rngM = GetRangeFromAddress(wb, sRangeText.Replace("'", ""))
        sRangeText = hiddenWS.Cells.Find(HorizontalWeights).Offset(0, 1).Value
        rngHorizWeight = GetRangeFromAddress(wb, sRangeText.Replace("'", ""))
        sRangeText = hiddenWS.Cells.Find(VerticalRatings).Offset(0, 1).Value
        rngP = GetRangeFromAddress(wb, sRangeText.Replace("'", ""))
        sRangeText = hiddenWS.Cells.Find(VerticalWeights).Offset(0, 1).Value
        rngVertWeight = GetRangeFromAddress(wb, sRangeText.Replace("'", ""))
        sRangeText = hiddenWS.Cells.Find(MarketSizes).Offset(0, 1).Value
        rngMrktSzs = GetRangeFromAddress(wb, sRangeText.Replace("'", ""))
        ' Collects the column headings of the horizontal ratings, skipping column 1. The array
        ' starts as Nothing and grows by one slot each pass, so after the loop it holds
        ' Columns.Count - 1 names.
        For N = 2 To rngM.Columns.Count
            If IsNothing(vIndices) Then
                ReDim vIndices(0)
            Else
                ReDim Preserve vIndices(vIndices.GetUpperBound(0) + 1)
            End If
            vIndices(vIndices.GetUpperBound(0)) = rngM.Item(1, N).Value
        Next
        ' Same growth pattern for the weight-set headings, this time starting from column 1, one
        ' per matrix.
        For N = 1 To rngHorizWeight.Columns.Count
            If IsNothing(hIndices) Then
                ReDim hIndices(0)
            Else
                ReDim Preserve hIndices(hIndices.GetUpperBound(0) + 1)
            End If
            hIndices(hIndices.GetUpperBound(0)) = rngHorizWeight.Item(1, N).Value
        Next

        Trace.WriteLine("    got weights, finding last row")
        Trace.Flush()

        ws = hiddenWS
        ' The block area starts at the cell that holds the MarketSizes label on the hidden sheet,
        ' and every matrix block is placed relative to this anchor.
        sAddress = ws.Cells.Find(MarketSizes).Address
        rngMemory = ws.Range(sAddress)

        iRowH = 0
        iColH = 0
        ' One pass per weight column K, plus one extra pass. On that last pass K is stepped back
        ' to the final column and brnLastWasVertical is set, so the final matrix is rebuilt. Its
        ' chart is neither renamed nor moved, and it is deleted before Exit For ends the loop.
        For K = 1 To rngHorizWeight.Columns.Count + 1
            ' if this is a second pass add some details
            If rngHorizWeight.Columns.Count + 1 = K Then
                K -= 1
                brnLastWasVertical = True
            End If

            ' Moves the anchor down past the previous block. On the first pass iRowH is 0, so the
            ' block starts 3 rows under the label. A pass leaves iRowH at 4, so each next block
            ' starts 7 rows below the previous one.
            rngMemory = rngMemory.Offset(iRowH + 3, 0)
            iColH = 0
            iRowH = 0 ' Set the number of rows that this "cell" will take up (4)
            Trace.WriteLine("    ...adding row headers")
            Trace.Flush()
            ' Row 0 of the block is the title. Rows 1 to 4 hold label, x, y and size, matching the
            ' SetSourceData range and the series references used for the chart below.
            SetCell(rngMemory, "Matrix " & K & " - " & rngHorizWeight.Item(1, K).Value, 14, True, True, 41, False, False, Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter)
            iRowH += 1
            SetCell(rngMemory.Offset(iRowH, iColH), "label", 10, False, False, vbBlack, False, False, Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter)
            SetCell(rngMemory.Offset(iRowH + 1, iColH), "x", 10, False, False, vbBlack, False, False, Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter)
            SetCell(rngMemory.Offset(iRowH + 2, iColH), "y", 10, False, False, vbBlack, False, False, Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter)
            SetCell(rngMemory.Offset(iRowH + 3, iColH), "size", 10, False, False, vbBlack, False, False, Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter)
            ' I believe there is a bug in the field names.  However, since the labels will be hard coded in the workbook they should be corrected at that point.

            FormatFactorsHeadings(hiddenWS.Range(rngMemory.Offset(iRowH, iColH), rngMemory.Offset(iRowH + 3, iColH)))
            Trace.WriteLine("    ...first column loop")
            Trace.Flush()

            ' Holds the horizontal ratings without their heading row and column, indexed (rating
            ' row - 2, option column - 2). Here it feeds the demo hash.
            ReDim vAxisLabels(rngM.Rows.Count - 2, rngM.Columns.Count - 2)
            iRowH += 1

            For I = 2 To rngM.Columns.Count
                iColH += 1
                hiddenWS.Columns(rngMrktSzs.Offset(1, iColH).Column).ColumnWidth = 15
                SetCell(rngMemory.Offset(1, iColH), CStr(rngM.Item(1, I).Value), 10, True, False, vbBlack, False, True, Excel.XlHAlign.xlHAlignCenter, Excel.XlHAlign.xlHAlignCenter)
                rngMemory.Offset(1, iColH).BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)

                valSave = 0
                valCalc = 0
                ' valSave sums the weights of set K and valCalc sums weight times rating, so the
                ' written value is (weighted average - 1) / 4, which maps ratings 1 to 5 onto 0 to
                ' 1. For weights 2 and 3 with ratings 5 and 3, valCalc is 19 and valSave is 5,
                ' giving (19 - 5) / 20 = 0.7. If all weights are 0, the Double division yields
                ' NaN.
                For H = 2 To rngM.Rows.Count
                    x = rngHorizWeight.Item(H, K).Value
                    y = rngM.Item(H, I).Value
                    vAxisLabels(H - 2, I - 2) = y
                    valSave += x
                    valCalc += x * y
                Next
                SetCell(rngMemory.Offset(iRowH, iColH), CStr((valCalc - valSave) / (4 * valSave)), 10, False, False, vbBlack, False, False, Excel.XlHAlign.xlHAlignCenter, Excel.XlHAlign.xlHAlignCenter)
                rngMemory.Offset(iRowH, iColH).NumberFormat = "0.000"
                rngMemory.Offset(iRowH, iColH).BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
            Next

            Trace.WriteLine("   Demo?  " & CStr(bDemo))
            Trace.Flush()

            ' In demo mode the hash of the rating array must match the default stored for the
            ' original workbook. On a mismatch the demo message is shown and the whole method
            ' returns, leaving any blocks and charts already made.
            If bDemo = True Then
                hashval = Licensing.Findhash(vAxisLabels)
                csv = Licensing.GetDefaultHash(wbOrig, HiddenSheetName)
                If CStr(hashval) <> CStr(csv) Then
                    Trace.WriteLine("Saved:  " & csv)
                    Trace.Flush()
                    Licensing.MessageBoxCommercialDemo()
                    Exit Sub
                End If
            End If


            Trace.WriteLine("    ...second column loop")
            Trace.Flush()

            ' Row 3, the y row, gets the same weighted score over the vertical ratings, using
            ' weight column K of the vertical weights.
            iRowH += 1
            iColH = 0

            For I = 2 To rngP.Columns.Count

                valSave = 0
                valCalc = 0

                For J = 2 To rngP.Rows.Count
                    x = rngVertWeight.Item(J, K).Value
                    y = rngP.Item(J, I).Value
                    valSave += x
                    valCalc += x * y
                Next

                iColH += 1
                SetCell(rngMemory.Offset(iRowH, iColH), CStr((valCalc - valSave) / (4 * valSave)), 10, False, False, vbBlack, False, False, Excel.XlHAlign.xlHAlignCenter, Excel.XlHAlign.xlHAlignCenter)
                rngMemory.Offset(iRowH, iColH).NumberFormat = "0.000"
                rngMemory.Offset(iRowH, iColH).BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)

            Next

            Trace.WriteLine("    ...third column loop")
            Trace.Flush()

            ' Row 4, the size row, copies row 2 of the market-size range, one value per option
            ' column.
            iRowH += 1
            iColH = 0

            For I = 1 To rngMrktSzs.Columns.Count
                Trace.WriteLine("       item " & I)
                Trace.Flush()

                iColH += 1
                SetCell(rngMemory.Offset(iRowH, iColH), CStr(rngMrktSzs.Item(2, I).Value), 10, False, False, vbBlack, False, False, Excel.XlHAlign.xlHAlignCenter, Excel.XlHAlign.xlHAlignCenter)
                rngMemory.Offset(iRowH, iColH).BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)

                Trace.WriteLine("       Assigning bubble size")
                Trace.Flush()

            Next

            Trace.WriteLine("    adding chart " & K)
            Trace.Flush()

            ' A new chart is built from rows 1 to 4 of the block. Errors while setting the source
            ' data or the bubble type are swallowed, so the chart is still placed on its own sheet
            ' and filled by the series loop below.
            chrt = xlApp.Charts.Add
            Trace.WriteLine("    ... moving chart " & K)
            Trace.Flush()
            Try
                chrt.SetSourceData(hiddenWS.Range(rngMemory.Offset(1, 1), rngMemory.Offset(4, rngMrktSzs.Columns.Count)))
                chrt.ChartType = Excel.XlChartType.xlBubble3DEffect
            Catch ex As Exception
            End Try

            chrt.Location(Excel.XlChartLocation.xlLocationAsNewSheet)

            Trace.WriteLine("    ...deleting series")
            Trace.Flush()
            For N = 1 To chrt.SeriesCollection.Count
            Next

            Trace.WriteLine("    series deleted")
            Trace.Flush()

            iColH = 0

            For I = 1 To rngMrktSzs.Columns.Count
                iColH += 1
                If I > chrt.SeriesCollection.Count Then
                    Trace.WriteLine("    adding series for " & I)
                    Trace.Flush()
                    chrt.SeriesCollection.NewSeries()
                End If
                Trace.WriteLine("    Getting worksheet name")
                Trace.Flush()
                Dim wsName As String = rngMemory.Worksheet.Name
                Trace.WriteLine("    Got " & wsName)
                Trace.WriteLine("    Getting range")
                Trace.Flush()
                ' Address with default row and column arguments gives an absolute R1C1 reference
                ' such as R5C3.
                Dim rng As String = rngMemory.Offset(1, iColH).Address(, , Excel.XlReferenceStyle.xlR1C1).ToString()
                Trace.WriteLine("    Got " & rng)
                Trace.Flush()
                Trace.WriteLine("    Getting series " & I & " of " & chrt.SeriesCollection.Count)
                Trace.Flush()
                seCurrent = chrt.SeriesCollection(I)
                Trace.WriteLine("    Setting name for " & I)
                Trace.Flush()
                Trace.WriteLine("    Was " & seCurrent.Name)
                Trace.Flush()
                sFormula = "=" & wsName & "!" & rng
                ' testName stays True only if the assignment below throws, which selects the A1
                ' retry.
                testName = True
                Try
                    seCurrent.Name = sFormula
                    testName = False
                Catch ex As System.Exception
                End Try

                ' Because of Excel's exceptions that are not always reported, it appears that the line above does not
                ' always fail with an excepton.  If this fails, then switch to an absolute addressing to see if
                ' that fixes the problem.
                If testName = True Then
                    rng = rngMemory.Offset(1, iColH).Address(, , Excel.XlReferenceStyle.xlA1).ToString()
                    sFormula = "=" & wsName & "!" & rng
                    seCurrent.Name = sFormula
                    testName = False
                End If

                Trace.WriteLine("    Setting XValues for " & I)
                Trace.Flush()
                wsName = "=" & rngMemory.Worksheet.Name & "!" & rngMemory.Offset(2, iColH).Address(, , Excel.XlReferenceStyle.xlR1C1).ToString()
                Trace.WriteLine("    Got " & wsName)
                Trace.WriteLine("    Settings XValues ")
                Trace.Flush()
                seCurrent.XValues = wsName
                Trace.WriteLine("    Setting Values for " & I)
                Trace.Flush()
                chrt.SeriesCollection.Item(I).Values = "=" & rngMemory.Worksheet.Name & "!" & rngMemory.Offset(3, iColH).Address(, , Excel.XlReferenceStyle.xlR1C1).ToString()
                Trace.WriteLine("       Assigning bubble size")
                Trace.Flush()
                chrt.SeriesCollection.Item(I).BubbleSizes = "=" & rngMemory.Worksheet.Name & "!" & rngMemory.Offset(4, iColH).Address(, , Excel.XlReferenceStyle.xlR1C1).ToString()
                Trace.WriteLine("       Setting series name (again)")
                Trace.Flush()
            Next

            ' see if this is valid
            If Not IsNothing(chrt) Then
                Trace.WriteLine("    chart is something")
                Trace.Flush()
                ' the name of chart uses the horizontal values list
                If brnLastWasVertical = False Then
                    If rngHorizWeight.Columns.Count = 1 Then
                        NewWorksheetName = "GE Matrix"
                        chrt.Name = NewWorksheetName
                    Else
                        NewWorksheetName = GetValidWorkSheetName("GE Matrix " & K & " (" & rngHorizWeight.Item(1, K).Value & ")")
                        chrt.Name = NewWorksheetName
                    End If

                    ' Excel limits sheet names to 31 characters, so a longer name is looked up by
                    ' its first 31. The sheet then goes after sheet K + 1, so chart 1 follows
                    ' sheet 2, chart 2 follows sheet 3, and so on.
                    If NewWorksheetName.Length > 31 Then
                        wb.Sheets(NewWorksheetName.Substring(0, 31)).Move(, wb.Sheets(K + 1))
                    Else
                        wb.Sheets(NewWorksheetName).Move(, wb.Sheets(K + 1))
                    End If
                End If ' brnLastWasVertical

                With chrt
                    ' if a healthsave check has been performed then this should not be necessary
                    If rngHorizWeight.Columns.Count > 1 Then
                        .HasTitle = True
                        .ChartTitle.Characters.Text = rngHorizWeight.Item(1, K).Value.ToString
                    Else
                        .HasTitle = False
                    End If
                    .Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).HasTitle = True
                    .Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).AxisTitle.Characters.Text = rngM.Item(1, 1).Value.ToString
                    .Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).HasTitle = True
                    .Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).AxisTitle.Characters.Text = rngP.Item(1, 1).Value.ToString

                    .HasLegend = False
                    ' With the legend off, the data labels show only the series name, which is the
                    ' option heading taken from row 1 of the block.
                    .ApplyDataLabels(AutoText:=True, LegendKey:=False, HasLeaderLines:=False, ShowSeriesName:=True, ShowCategoryName:=False, ShowValue:=False, ShowPercentage:=False, ShowBubbleSize:=False)
                End With

                Trace.WriteLine("        GE.StartComputing - formatting chart")
                Trace.Flush()

                With chrt.PlotArea
                    .Border.ColorIndex = 16
                    .Border.Weight = Excel.XlBorderWeight.xlThin
                    .Border.LineStyle = Excel.XlLineStyle.xlContinuous

                    ' The plot area uses the picture from GetImagePath as its fill. If that
                    ' throws, a palette colour with a pattern fill is used instead.
                    Try
                        .Fill.UserPicture(GetImagePath())
                        Trace.WriteLine("            GE.StartComputing - using image fill")
                        Trace.Flush()
                    Catch ex As System.Exception
                        Trace.WriteLine("            GE.StartComputing - using solid fill")
                        Trace.WriteLine(ex.Message)
                        Trace.Flush()
                        .Interior.ColorIndex = 2
                        .Interior.PatternColorIndex = 1
                        .Interior.Pattern = Excel.Constants.xlBoth
                    End Try

                    Trace.WriteLine("            GE.StartComputing - setting chart visibility")
                    Trace.Flush()
                    .Fill.Visible = Microsoft.Office.Core.MsoTriState.msoTrue

                End With

                Trace.WriteLine("        GE.StartComputing - formatting Category axis")
                Trace.Flush()

                ' Both axes are fixed from 0 to 1 to match the score range, with major gridlines
                ' every 0.3333 that split the plot into a three-by-three grid. Tick labels are
                ' hidden.
                With chrt.Axes(Excel.XlAxisType.xlCategory)
                    .HasMajorGridlines = True
                    .HasMinorGridlines = False
                    .MajorTickMark = Excel.Constants.xlNone
                    .MinorTickMark = Excel.Constants.xlNone
                    .TickLabelPosition = Excel.Constants.xlNone
                    .MinimumScale = 0
                    .MaximumScale = 1
                    .MajorUnit = 0.3333
                    .MinorUnitIsAuto = True
                    .MinorUnit = 0.06666
                    .Crosses = Excel.Constants.xlAutomatic
                    .DisplayUnit = Excel.Constants.xlNone
                    .ScaleType = Excel.XlScaleType.xlScaleLinear
                    .ReversePlotOrder = False
                End With

                With chrt.Axes(Excel.XlAxisType.xlValue)
                    .HasMajorGridlines = True
                    .HasMinorGridlines = False
                    .MajorTickMark = Excel.Constants.xlNone
                    .MinorTickMark = Excel.Constants.xlNone
                    .TickLabelPosition = Excel.Constants.xlNone
                    .MinimumScale = 0
                    .MaximumScale = 1
                    .MajorUnit = 0.3333
                    .MinorUnitIsAuto = True
                    .MinorUnit = 0.06666
                    .Crosses = Excel.Constants.xlAutomatic
                    .DisplayUnit = Excel.Constants.xlNone
                    .ScaleType = Excel.XlScaleType.xlScaleLinear
                    .ReversePlotOrder = False
                End With

            End If ' If Not IsNothing(chrt) Then

            ' The extra pass ends here. Its chart is deleted with alerts off so Excel asks for no
            ' confirmation, then the loop stops.
            If brnLastWasVertical Then
                xlApp.DisplayAlerts = False
                chrt.Delete()
                xlApp.DisplayAlerts = True
                Exit For
            End If

        Next
        ' Leaves the second sheet of the workbook selected once all charts are placed.
        wb.Sheets(2).Select()
        xlApp.ScreenUpdating = True
    End Sub

End Class
