' Formats result tables on the analysis sheet and builds a new template workbook for data entry.
' FormatTable takes the table's top-left anchor cell (FillRange) and counts of row and column
' headers. It shades and borders the header row and header column, then uses the table title to
' pick number formats, formulas and highlighting. CreateTemplate reads the template size from one
' of two dialogs into shared fields, checks that size against the sheet's row limit, then calls
' StartCreation. StartCreation builds a workbook with one visible sheet and one hidden sheet, then
' hands off to FormatTemplate and WriteCellRanges, with screen updating restored in a Finally.
Imports Microsoft.Office.Interop
Imports System.Windows.Forms

Partial Public Class MNLAnalysis

#Region "  Variables  "

#End Region

#Region "  Formatting  "
    ''' <summary>
    ''' Everything is laid out relative to FillRange: column headers run right from it, row headers
    ''' run down from it, and data fills Offset(1,1) to Offset(RowHeaderCount, ColHeaderCount). For
    ''' example, with anchor B5, RowHeaderCount 3 and ColHeaderCount 2, the header row is B5:D5, the
    ''' header column is B5:B8 and the data is C6:D8. Titles are compared in upper case, so case
    ''' does not matter, and TableNumber is read only for "Confusion Matrix".
    ''' </summary>
    Private Sub FormatTable(ByVal Title As String, ByVal FillRange As Excel.Range, ByVal RowHeaderCount As Integer, _
                                ByVal ColHeaderCount As Integer, ByVal TableNumber As Integer)
        Dim cnt As Integer = 0
        Dim i As Integer
        Dim j As Integer
        Dim strFirstCol As String
        Dim strFirstRow As String
        Dim strFormula As String
        Dim xRng As Excel.Range
        Dim xBdr As Excel.Border

        ''Group header formatting
        xRng = _wksAnalysis.Range(FillRange.Offset(0, 0), FillRange.Offset(0, ColHeaderCount))
        ' The range just built is the anchor plus the ColHeaderCount cells to its right, i.e. the
        ' column header strip.
        xRng.Font.Size = 10
        xRng.Font.Bold = False
        xRng.Font.Italic = False
        xRng.Font.ColorIndex = 0
        xRng.WrapText = True
        xRng.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        xRng.VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
        xRng.Interior.ColorIndex = 15
        xRng.Interior.Pattern = Excel.XlPattern.xlPatternSolid
        xRng.BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin, Excel.XlColorIndex.xlColorIndexAutomatic)
        ' Inner dividers are added only when the strip has more than one cell; a lone anchor cell
        ' gets just the outline.
        If xRng.Columns.Count > 1 Or xRng.Rows.Count > 1 Then
            xBdr = xRng.Borders(Excel.XlBordersIndex.xlInsideVertical)
            xBdr.LineStyle = Excel.XlLineStyle.xlContinuous
            xBdr.Weight = Excel.XlBorderWeight.xlThin
            xBdr.ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
            xBdr = Nothing
        End If
        xRng = Nothing

        ''Variable header formatting
        xRng = _wksAnalysis.Range(FillRange.Offset(0, 0), FillRange.Offset(RowHeaderCount, 0))
        ' The range here is the anchor plus the RowHeaderCount cells below it, divided by
        ' horizontal rather than vertical inner lines.
        xRng.Font.Size = 10
        xRng.Font.Bold = False
        xRng.Font.Italic = False
        xRng.Font.ColorIndex = 0
        xRng.WrapText = True
        xRng.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
        xRng.VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
        xRng.Interior.ColorIndex = 15
        xRng.Interior.Pattern = Excel.XlPattern.xlPatternSolid
        xRng.BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin, Excel.XlColorIndex.xlColorIndexAutomatic)
        If xRng.Columns.Count > 1 Or xRng.Rows.Count > 1 Then
            xBdr = xRng.Borders(Excel.XlBordersIndex.xlInsideHorizontal)
            xBdr.LineStyle = Excel.XlLineStyle.xlContinuous
            xBdr.Weight = Excel.XlBorderWeight.xlThin
            xBdr.ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
            xBdr = Nothing
        End If
        xRng = Nothing

        ''Margin header formatting
        xRng = FillRange.Offset(0, 0)
        ' The anchor cell belongs to both header strips, so it is restyled after them; its bold
        ' font would otherwise be overwritten by the non-bold settings above.
        xRng.Font.Size = 10
        xRng.Font.Bold = True
        xRng.Font.Italic = False
        xRng.Font.ColorIndex = 0
        xRng.WrapText = True
        xRng.HorizontalAlignment = Excel.XlHAlign.xlHAlignGeneral
        xRng.VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
        xRng = Nothing

        ''Data formatting
        xRng = _wksAnalysis.Range(FillRange.Offset(1, 1), FillRange.Offset(RowHeaderCount, ColHeaderCount))
        ' Only the data block below and right of the headers is formatted from here on.
        xRng.Font.Size = 10
        xRng.Font.Bold = False
        xRng.Font.Italic = False
        xRng.Font.ColorIndex = 0
        xRng.WrapText = True
        xRng.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        xRng.VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
        Select Case UCase(Title)
            Case UCase("Variable Averages"), UCase("Coefficient Estimates")
                xRng.NumberFormat = "0.00"
            Case UCase("Confusion Matrix")
                ' TableNumber 1 holds whole-number counts; table 2 holds row percentages, whose
                ' formulas are written further down.
                If TableNumber = 1 Then
                    xRng.NumberFormat = "0"
                ElseIf TableNumber = 2 Then
                    xRng.NumberFormat = "0.0%"
                Else
                    xRng.NumberFormat = "General"
                End If
            Case UCase("Estimated Choice Probabilities")
                xRng.NumberFormat = "0"
                ' After the whole block is set to "0", a sub-block gets two decimals: the data
                ' rows except the last, in the first third of the columns. For example,
                ' ColHeaderCount 6 gives columns 1 to 2. The last row is left out because it
                ' becomes the averages row.
                _wksAnalysis.Range(FillRange.Offset(1, 1), FillRange.Offset(RowHeaderCount - 1, ColHeaderCount / 3)).NumberFormat = "0.00"
            Case UCase("Elasticities")
                xRng.NumberFormat = "0.00"
            Case Else
                xRng.NumberFormat = "General"
        End Select
        xRng.BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin, Excel.XlColorIndex.xlColorIndexAutomatic)
        ' Inner borders need more than one column or row, so each direction is checked separately.
        If xRng.Columns.Count > 1 Then
            xBdr = xRng.Borders(Excel.XlBordersIndex.xlInsideVertical)
            xBdr.LineStyle = Excel.XlLineStyle.xlContinuous
            xBdr.Weight = Excel.XlBorderWeight.xlThin
            xBdr.ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
            xBdr = Nothing
        End If
        If xRng.Rows.Count > 1 Then
            xBdr = xRng.Borders(Excel.XlBordersIndex.xlInsideHorizontal)
            xBdr.LineStyle = Excel.XlLineStyle.xlContinuous
            xBdr.Weight = Excel.XlBorderWeight.xlThin
            xBdr.ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
            xBdr = Nothing
        End If
        xRng = Nothing

        ' A second pass, again keyed on title, adds content and highlighting on top of the
        ' formats.
        Select Case UCase(Title)
            Case UCase("Estimated Choice Probabilities")
                ''Add Respondent IDs
                If _bRespondentsAvailable = True Then
                    ' The range has RowHeaderCount rows starting two rows below the anchor.
                    ' Range.Item is 1-based relative to the first cell, so writing starts at index
                    ' 0 and places the first ID one row up, on the first data row.
                    xRng = _wksAnalysis.Range(FillRange.Offset(2, 0), FillRange.Offset(RowHeaderCount + 1, 0))
                    ' With a positive threshold, the last Rows-1 IDs in the list are written. For
                    ' example, 10 IDs and 4 rows gives i = 7 to 9. Otherwise, every ID is written
                    ' only when the count matches Rows-1 exactly, and on a mismatch no IDs are
                    ' written.
                    If _lPercent_threshold > 0 Then
                        For i = (_arRespondentID.Count - xRng.Rows.Count + 1) To _arRespondentID.Count - 1
                            xRng(cnt).value = _arRespondentID.Item(i)
                            cnt = cnt + 1
                        Next i
                    Else
                        If xRng.Rows.Count - 1 = _arRespondentID.Count Then
                            For i = 0 To _arRespondentID.Count - 1
                                xRng(cnt).value = _arRespondentID.Item(i)
                                cnt = cnt + 1
                            Next i
                        End If
                    End If
                End If
                'Add averages
                xRng = FillRange.Offset(RowHeaderCount, 0)
                ' The row at Offset(RowHeaderCount, 0) is the averages row, so its label cell is
                ' bolded.
                xRng.Font.Size = 10
                xRng.Font.Bold = True
                xRng.Font.Italic = False
                xRng.Font.ColorIndex = 0
                xRng.HorizontalAlignment = Excel.XlHAlign.xlHAlignGeneral
                xRng.VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
                xRng = Nothing
                ' Each data column gets an AVERAGE over its rows 1 to RowHeaderCount-1. For
                ' example, with anchor B5 and RowHeaderCount 4, column 1 gets =Average(C6:C8) in
                ' C9. Despite its name, strFirstCol holds the last row's address. The "$" signs
                ' are stripped so the references are relative.
                For i = 1 To ColHeaderCount
                    strFirstRow = FillRange.Offset(1, i).AddressLocal
                    strFirstCol = FillRange.Offset((RowHeaderCount - 1), i).AddressLocal
                    xRng = FillRange.Offset(RowHeaderCount, i)
                    xRng.Formula = "=Average(" & strFirstRow.Replace("$", "") & ":" & strFirstCol.Replace("$", "") & ")"
                    xRng.Font.Size = 10
                    xRng.Font.Bold = True
                    xRng.Font.Italic = False
                    xRng.Font.ColorIndex = 0
                    xRng.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    xRng.VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
                    xRng.NumberFormat = "0.00"
                    xRng = Nothing
                Next i
            Case UCase("Confusion Matrix")
                ' Table 2 is computed from table 1, which must sit directly above with the same
                ' shape and one spacer row. Cell (i, j) reads the cell RowHeaderCount+2 rows up
                ' and divides it by that source row's sum. For example, with RowHeaderCount 2,
                ' cell Offset(1, j) reads Offset(-3, j). A zero row sum shows "No Obs." instead of
                ' dividing by zero.
                If TableNumber = 2 Then
                    For i = 1 To RowHeaderCount
                        For j = 1 To ColHeaderCount
                            With FillRange
                                strFormula = "=IF(SUM(" & _
                                            FillRange.Offset((0 - (RowHeaderCount + 1)) + (i - 1), 1).Address & ":" & _
                                            FillRange.Offset((0 - (RowHeaderCount + 1)) + (i - 1), ColHeaderCount).Address & _
                                            ")<>0," & _
                                            .Offset((0 - (RowHeaderCount + 1)) + (i - 1), j).Address & "/" & _
                                            "SUM(" & _
                                            FillRange.Offset((0 - (RowHeaderCount + 1)) + (i - 1), 1).Address & ":" & _
                                            FillRange.Offset((0 - (RowHeaderCount + 1)) + (i - 1), ColHeaderCount).Address & _
                                            "), ""No Obs."")"
                            End With
                            xRng = FillRange.Offset(i, j)
                            xRng.Formula = strFormula.Replace("$", "")
                            xRng.Font.Size = 10
                            xRng.Font.Bold = False
                            xRng.Font.Italic = False
                            xRng.Font.ColorIndex = 0
                            xRng.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                            xRng.VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
                            xRng.NumberFormat = "0.0%"
                            xRng = Nothing
                        Next j
                    Next i
                    ' This cell lies two rows below the last data row, in the last column; only
                    ' its style is set here, not its contents.
                    xRng = FillRange.Offset(RowHeaderCount + 2, ColHeaderCount)
                    xRng.Font.Bold = True
                    xRng.NumberFormat = "0.0%"
                    xRng = Nothing
                End If
                'Bold the diagonal(s)
                For i = 1 To RowHeaderCount
                    ' Bolds cells (i, i) for i up to RowHeaderCount, measured from the anchor, so
                    ' the header row and column are not counted.
                    FillRange.Offset(i, i).Font.Bold = True
                Next
            Case UCase("Elasticities")
                'Bold the diagonal(s)
                For i = 1 To RowHeaderCount
                    ' Same diagonal bolding as for the confusion matrix.
                    FillRange.Offset(i, i).Font.Bold = True
                Next i
            Case UCase("Coefficient Estimates")
                ' For each data row except the last, the value at column offset 3 is tested
                ' against a magnitude of 1.96. When it passes, the value in column offset 1 is
                ' bolded and colored with palette index 3 if negative or 10 if positive. A value
                ' of exactly zero matches neither branch.
                For i = 1 To RowHeaderCount - 1
                    If FillRange.Offset(i, 3).Value < 0 And Math.Abs(FillRange.Offset(i, 3).Value) >= 1.96 Then
                        With FillRange.Offset(i, 1)
                            .Font.Bold = True
                            .Font.ColorIndex = 3
                        End With
                    ElseIf FillRange.Offset(i, 3).Value > 0 And Math.Abs(FillRange.Offset(i, 3).Value) >= 1.96 Then
                        With FillRange.Offset(i, 1)
                            .Font.Bold = True
                            .Font.ColorIndex = 10
                        End With
                    End If
                Next
        End Select
    End Sub

#End Region

#Region "  Public Methods"
    ''' <summary>
    ''' Any exception, including the size-limit one thrown below, is caught here, traced and shown
    ''' in a message box instead of being passed to the caller. Cancelling any dialog ends the
    ''' method without creating anything.
    ''' </summary>
    Public Sub CreateTemplate(ByRef applicationObject As Object)
        Dim p As Integer
        Dim oParms As frmMNLTemplateMain

        Try
            Trace.WriteLine("    CreateTemplate:  Entered " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
            xlApp = CType(applicationObject, Excel.Application)

            oParms = New frmMNLTemplateMain
            If oParms.ShowDialog = DialogResult.OK Then
                If oParms.bInteractiveAssistant Then
                    Trace.WriteLine("    Show interactive assistant wizard " & Now.ToString("H:mm:ss:ffff"))
                    Trace.Flush()
                    _CurrentJob = enMNL.InteractiveTemplate
                    frmIATmpl = New frmMNLInteractiveTemplate
                    If frmIATmpl.ShowDialog = DialogResult.OK Then
                        _iRespondents = frmIATmpl.selOptions.Respondents
                        _iCases = frmIATmpl.selOptions.Cases
                        _iVariables = frmIATmpl.selOptions.Variables
						' An empty alternative list counts as one alternative, so the size product
						' below is never forced to zero by this factor.
						_iAlternatives = IIf(frmIATmpl.SelAlternative.AlternativeList.Count = 0, 1, frmIATmpl.SelAlternative.AlternativeList.Count)

                        ' With a workbook open, the real sheet row count is used. Otherwise the
                        ' limit comes from the version number: "12" or later maps to 1000000, and anything
                        ' else maps to 65500. Both stay just under the sheet maxima.
                        If Not IsNothing(xlApp.ActiveWorkbook) Then
                            p = xlApp.Rows.Count
                        Else
                            Select Case Val(xlApp.Version)
                                Case Is >= 12
                                    p = 1000000
                                Case Else
                                    p = 65500
                            End Select
                        End If
                        ' The four sizes are multiplied, plus 4 rows, and the result must not
                        ' exceed p. For example, 50 × 10 × 5 × 3 + 4 = 7504 fits under 65500. Note
                        ' that the Integer product can overflow for very large inputs, and any
                        ' such error also ends in the Catch below.
                        If (_iRespondents * _iCases * _iVariables * _iAlternatives + 4) <= p Then
                            StartCreation()
                        Else
                            Throw New Exception("Beyond Microsoft Excel Row/Column Limits.  Please use fewer options.")
                        End If
                    End If
                Else
                    Trace.WriteLine("    Show simple template creation form " & Now.ToString("H:mm:ss:ffff"))
                    Trace.Flush()
                    _CurrentJob = enMNL.SimpleTemplate
                    frmSimpleTmpl = New frmMNLSimpleTemplate
                    If frmSimpleTmpl.ShowDialog = DialogResult.OK Then
                        ' The simple path computes the same row limit as the interactive path,
                        ' before reading its four sizes.
                        If Not IsNothing(xlApp.ActiveWorkbook) Then
                            p = xlApp.Rows.Count
                        Else
                            Select Case Val(xlApp.Version)
                                Case Is >= 12
                                    p = 1000000
                                Case Else
                                    p = 65500
                            End Select
                        End If
                        _iRespondents = frmSimpleTmpl.Respondents
                        _iCases = frmSimpleTmpl.Cases
                        _iVariables = frmSimpleTmpl.Variables
                        _iAlternatives = frmSimpleTmpl.Alternatives

                        If (_iRespondents * _iCases * _iVariables * _iAlternatives + 4) <= p Then
                            StartCreation()
                        Else
                            Throw New Exception("Beyond Microsoft Excel Row/Column Limits.  Please use fewer options.")
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Trace.WriteLine("    Exception in MNLAnalysis::CreateTemplate:")
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Relies on xlApp, _CurrentJob and the size fields having been set beforehand, as
    ''' CreateTemplate does. Screen updating is turned off for speed, and the outer Finally turns it
    ''' back on even when adding the workbook fails and the inner handler rethrows.
    ''' </summary>
    Private Sub StartCreation()
        Dim x As Integer

        Trace.WriteLine("    About to add workbook " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        xlApp.ScreenUpdating = False
        Try
        Try
            _wbTmpl = xlApp.Workbooks.Add
        Catch ex As Exception
            Trace.WriteLine("    Failed adding workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
            Throw
        End Try

        Trace.WriteLine("    Added workbook " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        ' Deleting from the highest index down keeps the remaining indexes stable, which leaves
        ' only sheet 1.
        For x = _wbTmpl.Worksheets.Count To 2 Step -1
            _wbTmpl.Worksheets(x).Delete()
        Next x

        _wksMNLTmpl = _wbTmpl.Sheets.Item(1)
        Trace.WriteLine("    Found worksheet for template " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        ' _CurrentJob decides the sheet name: Analysis gives the data name, and every other job
        ' gives the template name.
        If _CurrentJob = enMNL.Analysis Then
            _wksMNLTmpl.Name = "Customer Choice Data"
        Else
            _wksMNLTmpl.Name = "Customer Choice Template"
        End If
        Trace.WriteLine("    Modified worksheet for template " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        _wksMNLHidden = _wbTmpl.Worksheets.Add
        Trace.WriteLine("    Found worksheet for hidden sheet " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        ' xlSheetHidden hides the sheet from view, but a user can still unhide it from Excel.
        _wksMNLHidden.Name = HiddenSheetName
        _wksMNLHidden.Visible = Excel.XlSheetVisibility.xlSheetHidden

        Trace.WriteLine("    Modified worksheet for hidden sheet " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        ' The first column of both sheets is narrowed to width 2.
        _wksMNLTmpl.Columns("A:A").ColumnWidth = 2
        _wksMNLHidden.Columns("A:A").ColumnWidth = 2

        ' Formatting of the visible template runs first, then the cell ranges are written to the
        ' hidden sheet.
        FormatTemplate()
        WriteCellRanges(_wksMNLHidden, MNLPref)

        Finally
            xlApp.ScreenUpdating = True
        End Try

    End Sub

#End Region

End Class
