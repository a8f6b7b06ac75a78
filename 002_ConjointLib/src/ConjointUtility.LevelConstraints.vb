' Writes an editable level-constraint grid onto a worksheet below an existing design block. The
' grid has one row per attribute and one column per level, up to the largest level count of any
' attribute. Its position comes entirely from the design range passed in. The title and
' instruction lines are written first. Each grid cell then gets either a prompt or a gray fill
' where that attribute has fewer levels. The finished block is handed to WriteRangeToHiddenSheet
' with the active workbook, and a range of the same size is returned.
Imports Microsoft.Office.Interop
Partial Public Class ConjointUtility


    ''' <summary>
    ''' Throws if the design range, sheet or study is Nothing; applicationObject is late-bound and
    ''' only its ActiveWorkbook is used.
    ''' </summary>
    Public Shared Function WriteLevelConstraints(ByVal applicationObject As Object, ByVal sheet As Excel.Worksheet, ByVal study As StudyDesign, ByVal designRange As Excel.Range) As Excel.Range
        If designRange Is Nothing Then
            Throw New ArgumentNullException("designRange")
        End If
        If sheet Is Nothing Then
            Throw New ArgumentNullException("sheet")
        End If
        If study Is Nothing Then
            Throw New ArgumentNullException("study")
        End If

        Dim range1 As Object
        Dim r As Object
        Dim i, maxlevels As Integer
        ' The title anchor sits two blank rows below the design range's last row, one column right
        ' of its first column.
        r = CType(designRange.Offset(designRange.Rows.Count + 2, 0).Cells(1, 2), Excel.Range)
        Trace.WriteLine("    Writing Level Constraints.")
        Trace.Flush()

        r.Value = "Level Constraints"
        With r.Font
            .Size = 14
            .Italic = True
            .Bold = True
            .ColorIndex = 41
        End With
        r.Offset(1, 0).Value = "Constraints for levels for market shares with optimal products."
        r.Offset(1, 0).Font.ColorIndex = 48
        r.Offset(1, 0).Font.Bold = True

        r.Offset(2, 0).Value = "A value of '1' means that the level will be included in optimal products."
        r.Offset(2, 0).Font.ColorIndex = 48
        r.Offset(2, 0).Font.Bold = True

        r.Offset(3, 0).Value = "A value of '0' means that the level will be ignored in optimal products."
        r.Offset(3, 0).Font.ColorIndex = 48
        r.Offset(3, 0).Font.Bold = True

        ' Moves to the first grid cell: the header row is four rows below the title, attribute
        ' labels go in the title's column, and level cells start one column to the right.
        r = r.Offset(5, 1)

        ' The grid width is the largest level count, so attributes with 3 and 5 levels give five
        ' level columns.
        maxlevels = 0
        For i = 0 To study.getNumAttributes - 1
            If maxlevels < study.getNumLevels(i) Then
                maxlevels = study.getNumLevels(i)
            End If
        Next

        'first set up header formatting and column widths and values for headers
        range1 = sheet.Range(r.Offset(-1, 0), r.Offset(-1, maxlevels - 1))
        range1.Interior.ColorIndex = 15
        range1.Interior.Pattern = Excel.XlPattern.xlPatternSolid
        range1.BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
        With range1.Borders(Excel.XlBordersIndex.xlInsideVertical)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .Weight = Excel.XlBorderWeight.xlThin
            .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
        End With

        ' The label column runs from the header row down to the last attribute row.
        range1 = sheet.Range(r.Offset(-1, -1), r.Offset(study.getNumAttributes - 1, -1))
        range1.Interior.ColorIndex = 15
        range1.Interior.Pattern = Excel.XlPattern.xlPatternSolid
        range1.BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
        With range1.Borders(Excel.XlBordersIndex.xlInsideHorizontal)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .Weight = Excel.XlBorderWeight.xlThin
            .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
        End With
        ' Only the attribute rows get the taller height; the header row keeps its own height.
        range1 = sheet.Range(r.Offset(0, -1), r.Offset(study.getNumAttributes - 1, -1))
        range1.RowHeight = 45

        For i = 0 To maxlevels - 1
            ' Widths are set by absolute sheet column index 3+i, not relative to r.
            CType(sheet.Columns(3 + i), Excel.Range).ColumnWidth = 20

            r.Offset(-1, i).Value = "Level " & (i + 1).ToString
            ' Unlocked cells stay editable if the sheet is later protected.
            r.Offset(-1, i).Locked = False
            r.Offset(-1, i).Font.Bold = True
        Next
        For i = 0 To study.getNumAttributes - 1
            r.Offset(i, -1).Value = study.getAttribute(i)
            r.Offset(i, -1).Locked = False
            r.Offset(i, -1).WrapText = True
        Next

        'set up formatting for inclusion too
        For i = 0 To study.getNumAttributes - 1
            For j As Integer = 0 To maxlevels - 1
                ' Cells past this attribute's own level count are grayed and emptied; with 3 and 5
                ' levels, row 0 grays columns 3 and 4. Cells(i+1, j+1) is the same cell as
                ' Offset(i, j) because Cells is 1-based.
                If j >= study.getNumLevels(i) Then
                    r.Cells(i + 1, j + 1).Interior.ColorIndex = 15
                    r.Cells(i + 1, j + 1).Interior.Pattern = Excel.XlPattern.xlPatternSolid
                    r.Offset(i, j).Value = ""
                Else
                    r.Offset(i, j).Value = "Enter '1' or '0' to indicate inclusion of " & study.getLevels(i, j)
                End If
                r.Offset(i, j).WrapText = True
            Next
        Next

        range1 = sheet.Range(r, r.Offset(study.getNumAttributes - 1, maxlevels - 1))
        range1.BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
        With range1.Borders(Excel.XlBordersIndex.xlInsideVertical)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .Weight = Excel.XlBorderWeight.xlThin
            .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
        End With
        With range1.Borders(Excel.XlBordersIndex.xlInsideHorizontal)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .Weight = Excel.XlBorderWeight.xlThin
            .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
        End With

        ' This outer range covers the header row and label column as well as the entry cells.
        range1 = sheet.Range(r.Offset(-1, -1), r.Offset(study.getNumAttributes - 1, maxlevels - 1))
        range1.BorderAround(Excel.XlLineStyle.xlDash, Excel.XlBorderWeight.xlMedium)

        ' Text format keeps typed 1 and 0 entries stored as text.
        range1.NumberFormat = "@"
        range1.VerticalAlignment = Excel.Constants.xlCenter

        WriteRangeToHiddenSheet(applicationObject.ActiveWorkbook, "level constraint", range1)

        'return the real data range
        r = sheet.Range(r.Offset(study.getNumAttributes + 6, 0), r.Offset(maxlevels + 6, 0))
        ' Same size as the whole block, shifted one column left; two attributes with three level
        ' columns give a 3-by-4 range starting on the header row in the design range's first
        ' column.
        Return range1.Offset(0, -1)
    End Function
End Class
