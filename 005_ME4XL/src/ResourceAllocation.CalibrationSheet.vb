' Builds the "Calibration" worksheet, where the user estimates, for each segment, the outcome
' reached at five effort levels. One routine lays out a title block, a grey column of effort-level
' labels and a grey row of segment headings. It then fills two columns per segment, one for effort
' and one for outcome, and what goes in them depends on whether _Effort and _Outcome are absolute
' or relative. Placement relies on shared class state: the template workbook, the anchor _rngTmpl,
' the _iRow/_iCol cursor and _iSegments. In absolute mode it also reads the base effort and
' outcome ranges, so those must be set before the call. It ends by writing the finished block's
' address into the preferences object passed ByRef.
Option Strict Off
Option Explicit On

Imports System.Drawing
Imports System.Diagnostics
Imports ME4XL.MEXL
Imports PEBasics = PrefStructures.HelperModule
Imports ME4XL.ConjointModule
Imports System.Math
Imports System.Globalization.CultureInfo
Imports ME4XL.HelperModule
Imports Microsoft.Office.Interop
Imports PrefStructures



Partial Public Class ResourceAllocation

#Region "Document Process"
    ''' <summary>Creates the Calibration to enable Simulations to be run</summary>
    Private Sub CreateCalibrationSheet(ByRef RApref As RAPreferences)
        ' Column offset from the anchor for the column being filled; it starts just right of the
        ' label column and moves on one after each effort and each outcome column.
        Dim dSecondCol As Integer
        Dim rngLocal As Object
        Dim sEffmax As String


        ' Excel raises an error when a sheet is renamed to a name the workbook already uses, so a
        ' second call on the same template would fail at the rename.
        _wksRACali = _wbTmpl.Worksheets.Add()
        Trace.WriteLine("    Added worksheet for Calibration " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        _wksRACali.Name = "Calibration"
        Trace.WriteLine("    Modified worksheet for Calibration " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        _wksRACali.Columns("A:A").ColumnWidth = 2
        ' Resets the shared cursor; every later position is an offset from B2, and after the three
        ' title lines _iRow is 3, so the header row is sheet row 5.
        _iRow = 0
        _iCol = 0

        Trace.WriteLine("    Starting to write actual calibration" & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        _rngTmpl = Nothing
        _rngTmpl = _wksRACali.Range("B2")
        _wksRACali.Columns(_rngTmpl.Offset(_iRow, _iCol).Column).ColumnWidth = 20.71

        Trace.WriteLine("       Creating Calibration data " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        SetCell(_rngTmpl.Offset(_iRow, _iCol), "Calibration Data", 14, True, True, 41, False, False, Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter, "General")


        _iRow = _iRow + 1
        SetCell(_rngTmpl.Offset(_iRow, _iCol), "For each segment, estimate outcomes for different levels of efforts", 10, True, False, 48, False, False, Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter, "General")
        ' The keyword hint shown to the user matches the effort mode, because relative mode adds
        ' "Current effort" as a 100% keyword.
        Select Case _Effort
            Case enCalibration.Absolute
                sEffmax = "You can use the keywords ""None"" (=0) and ""Saturation"" (=infinity) to describe effort levels"
            Case enCalibration.Relative
                sEffmax = "You can use the keywords ""None"" (=0%), ""Current effort"" (=100%) and ""Saturation"" (=infinity) to describe effort levels"

        End Select
        _iRow = _iRow + 1
        SetCell(_rngTmpl.Offset(_iRow, _iCol), sEffmax, _
                        10, True, False, 48, False, False, Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter, "General")
        _iRow = _iRow + 1
        SetCell(_rngTmpl.Offset(_iRow, _iCol), "Effort levels / Segments", 10, True, False, 0, False, True, Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter, "General")


        Trace.WriteLine("       formatting Row headings " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        ' The label block is the header row plus the five effort rows below it; with the anchor at
        ' B2 and _iRow at 3 this is B5:B10.
        rngLocal = _wksRACali.Range(_rngTmpl.Offset(_iRow, _iCol), _
                _rngTmpl.Offset(_iRow + 5, _iCol))

        Trace.WriteLine("       formatting Row headings for " & rngLocal.Address.ToString & " " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        With rngLocal
            .Interior.ColorIndex = 15
            .Interior.Pattern = Excel.XlPattern.xlPatternSolid
            .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
            ' Inside borders are only applied when the block has more than one cell.
            If .Columns.Count > 1 Or .Rows.Count > 1 Then
                With .Borders(Excel.XlBordersIndex.xlInsideHorizontal)
                    .LineStyle = Excel.XlLineStyle.xlContinuous
                    .Weight = Excel.XlBorderWeight.xlThin
                    .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
                End With
            End If

        End With

        Trace.WriteLine("       formated Row headings for " & rngLocal.Address.ToString & " " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        Trace.WriteLine("       adding row heading text  " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        SetCell(_rngTmpl.Offset(_iRow + 1, _iCol), "Lowest effort", 10, False, False, 0, False, True, Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter, "General")
        SetCell(_rngTmpl.Offset(_iRow + 2, _iCol), "Low effort", 10, False, False, 0, False, True, Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter, "General")
        ' The middle row label comes from _currEffStr, the same text that relative mode writes
        ' into each effort column.
        SetCell(_rngTmpl.Offset(_iRow + 3, _iCol), _currEffStr, 10, False, False, 0, False, True, Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter, "General")
        SetCell(_rngTmpl.Offset(_iRow + 4, _iCol), "Higher effort", 10, False, False, 0, False, True, Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter, "General")
        SetCell(_rngTmpl.Offset(_iRow + 5, _iCol), "Highest effort", 10, False, False, 0, False, True, Excel.XlHAlign.xlHAlignGeneral, Excel.XlHAlign.xlHAlignCenter, "General")

        ' The header row spans one label column plus two columns per segment; with 3 segments this
        ' is B5:H5.
        rngLocal = _wksRACali.Range(_rngTmpl.Offset(_iRow, _iCol), _
        _rngTmpl.Offset(_iRow, _iCol + _iSegments * 2))

        Trace.WriteLine("       formatting Column headings for " & rngLocal.Address.ToString & " " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        With rngLocal
            .Interior.ColorIndex = 15
            .Interior.Pattern = Excel.XlPattern.xlPatternSolid
            .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)

            If .Columns.Count > 1 Or .Rows.Count > 1 Then

                With .Borders(Excel.XlBordersIndex.xlInsideVertical)
                    .LineStyle = Excel.XlLineStyle.xlContinuous
                    .Weight = Excel.XlBorderWeight.xlThin
                    .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
                End With
            End If

        End With

        Trace.WriteLine("       formated Column headings for " & rngLocal.Address.ToString & " " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        Trace.WriteLine("       adding Column headings text " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()


        ' The segment heading text is written against the same anchor and cursor.
        AddSegmentsText(_wksRACali, _rngTmpl, enSection.None, True)

        ' The data area is the five effort rows under the segment headings, e.g. C6:H10 for 3
        ' segments.
        rngLocal = _wksRACali.Range(_rngTmpl.Offset(_iRow + 1, _iCol + 1), _
                _rngTmpl.Offset(_iRow + 5, _iCol + _iSegments * 2))
        rngLocal.Columns.ColumnWidth = 10
        FormatDataArea(rngLocal)

        dSecondCol = _iCol + 1
        ' Each segment takes an effort column (j = 0) and then an outcome column (j = 1), at
        ' offsets 1+2*iSeg and 2+2*iSeg; segment index 1 of 3 lands in columns E and F.
        For iSeg As Integer = 0 To _iSegments - 1
            For j As Integer = 0 To 1


                Select Case j
                    Case 0

                        Select Case _Effort
                            ' In absolute mode the lowest row is the keyword None and the highest
                            ' is Saturation. The low and higher rows are derived from the
                            ' current-effort cell, so changing the base value rescales them.
                            Case enCalibration.Absolute
                                SetCell(_rngTmpl.Offset(_iRow + 1, dSecondCol), "None", 10, False, False, 0, False, True, Excel.XlHAlign.xlHAlignCenter, Excel.XlHAlign.xlHAlignCenter, "General")
                                rngLocal = Nothing
                                rngLocal = _wksRACali.Range( _
                                        _rngTmpl.Offset(_iRow + 2, dSecondCol), _
                                        _rngTmpl.Offset(_iRow + 2, dSecondCol))
                                ' Removing "$" makes the reference relative. With a current effort
                                ' of 200, this cell shows 100, and the 1.5 factor below gives 300.
                                rngLocal.Formula = "= " & _
                                        _rngTmpl.Offset(_iRow + 3, dSecondCol).Address(, , Excel.XlReferenceStyle.xlA1).Replace("$", "") _
                                        & "*0.5"
                                rngLocal = Nothing
                                rngLocal = _wksRACali.Range( _
                                        _rngTmpl.Offset(_iRow + 4, dSecondCol), _
                                        _rngTmpl.Offset(_iRow + 4, dSecondCol))
                                rngLocal.Formula = "= " & _
                                        _rngTmpl.Offset(_iRow + 3, dSecondCol).Address(, , Excel.XlReferenceStyle.xlA1).Replace("$", "") _
                                        & "*1.5"
                                rngLocal = Nothing
                                rngLocal = _wksRACali.Range( _
                                        _rngTmpl.Offset(_iRow + 3, dSecondCol), _
                                        _rngTmpl.Offset(_iRow + 3, dSecondCol))
                                ' Links the current-effort cell to the base data on another sheet.
                                ' The sheet name comes from _rngSumOfBaseEffort, and the cell
                                ' comes from _rngSumOfBaseOutcome.Cells.Item(0, iSeg+1). Excel's
                                ' relative Cells indexing resolves row 0 to the row just above
                                ' that range's first row, in this segment's column.
                                rngLocal.Formula = "= " & _rngSumOfBaseEffort.Worksheet.Name & "!" & _
                                        _rngSumOfBaseOutcome.Cells.Item(j, iSeg + 1).Address(, , Excel.XlReferenceStyle.xlA1).Replace("$", "")
                                SetCell(_rngTmpl.Offset(_iRow + 5, dSecondCol), "Saturation", 10, False, False, 0, False, True, Excel.XlHAlign.xlHAlignCenter, Excel.XlHAlign.xlHAlignCenter, "General")

                            Case enCalibration.Relative
                                ' The whole effort column gets a percent format, so entries stored
                                ' as fractions display as percentages; None and Saturation stay as
                                ' text keywords.
                                rngLocal = Nothing
                                rngLocal = _wksRACali.Range( _
                                            _rngTmpl.Offset(_iRow + 1, dSecondCol), _
                                            _rngTmpl.Offset(_iRow + 5, dSecondCol))
                                rngLocal.NumberFormat = "0%"
                                SetCell(_rngTmpl.Offset(_iRow + 1, dSecondCol), "None", 10, False, False, 0, False, True, Excel.XlHAlign.xlHAlignCenter, Excel.XlHAlign.xlHAlignCenter, "General")
                                ' The text "50%" is entered into a cell formatted "0%", which
                                ' Excel stores as the number 0.5; the 150% row works the same way.
                                SetCell(_rngTmpl.Offset(_iRow + 2, dSecondCol), "50%", 10, False, False, 0, False, True, Excel.XlHAlign.xlHAlignCenter, Excel.XlHAlign.xlHAlignCenter, "0%")
                                SetCell(_rngTmpl.Offset(_iRow + 3, dSecondCol), _currEffStr, 10, False, False, 0, False, True, Excel.XlHAlign.xlHAlignCenter, Excel.XlHAlign.xlHAlignCenter, "General")
                                SetCell(_rngTmpl.Offset(_iRow + 4, dSecondCol), "150%", 10, False, False, 0, False, True, Excel.XlHAlign.xlHAlignCenter, Excel.XlHAlign.xlHAlignCenter, "0%")
                                SetCell(_rngTmpl.Offset(_iRow + 5, dSecondCol), "Saturation", 10, False, False, 0, False, True, Excel.XlHAlign.xlHAlignCenter, Excel.XlHAlign.xlHAlignCenter, "General")


                        End Select
                        dSecondCol += 1


                    Case 1

                        ' Only the current-effort row of the outcome column is prefilled; the
                        ' other four rows are left for the user's estimates.
                        Select Case _Outcome
                            Case enCalibration.Absolute
                                rngLocal = Nothing
                                rngLocal = _wksRACali.Range( _
                                           _rngTmpl.Offset(_iRow + 3, dSecondCol), _
                                           _rngTmpl.Offset(_iRow + 3, dSecondCol))
                                ' Cells.Item(1, iSeg+1) is the first row of the base outcome
                                ' range, in this segment's column, so the current-effort outcome
                                ' tracks the base figure.
                                rngLocal.Formula = "= " & _rngSumOfBaseOutcome.Worksheet.Name & "!" & _
                                            _rngSumOfBaseOutcome.Cells.Item(j, iSeg + 1).Address(, , Excel.XlReferenceStyle.xlA1).Replace("$", "")

                            Case enCalibration.Relative
                                ' In relative mode outcomes are percentages. The current-effort
                                ' row is fixed at 100% as the reference that the other estimates
                                ' are compared against.
                                rngLocal = _wksRACali.Range(_rngTmpl.Offset(_iRow + 1, dSecondCol), _
                                        _rngTmpl.Offset(_iRow + 5, dSecondCol))
                                rngLocal.NumberFormat = "0%"
                                SetCell(_rngTmpl.Offset(_iRow + 3, dSecondCol), "100%", 10, False, False, 0, False, True, Excel.XlHAlign.xlHAlignCenter, Excel.XlHAlign.xlHAlignCenter, "0%")

                        End Select
                        dSecondCol += 1

                End Select
            Next
        Next

        Trace.WriteLine("       formatting data area with doted borders headings for " & rngLocal.Address.ToString & " " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        ' The dashed border surrounds the segment headings and data but not the label column,
        ' marking the area the user fills in.
        rngLocal = _wksRACali.Range(_rngTmpl.Offset(_iRow, _iCol + 1), _
                                    _rngTmpl.Offset(_iRow + 5, _iCol + _iSegments * 2))
        rngLocal.BorderAround(Excel.XlLineStyle.xlDash, Excel.XlBorderWeight.xlMedium)

        ' The stored range covers the same block as the dashed border, as an R1C1 address in local
        ' conventions. With 2 segments that is C5:F10, written as R5C3:R10C6, and the caller sees
        ' it through the ByRef parameter.
        RApref.CalibrationRange = "''" & _wksRACali.Name & "'!" & _
            _wksRACali.Range(_rngTmpl.Offset(_iRow, _iCol + 1), _
             _rngTmpl.Offset(_iRow + 5, _iCol + _iSegments * 2)).Addresslocal(, , Excel.XlReferenceStyle.xlR1C1)

    End Sub
#End Region

End Class
