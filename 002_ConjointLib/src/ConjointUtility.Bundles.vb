' Lays out a conjoint study's bundles on an Excel worksheet as a formatted grid, placed a few rows
' below an existing design range. Attribute names run down a gray label column, one column per
' bundle follows with gray "Bundle n" headers, and each cell holds that bundle's level for the
' attribute. The whole block can also be copied to a hidden sheet under the name "bundles". The
' caller gets back the cell just below the grid where the user is to enter rankings.
Imports System.Math
Imports System.Collections.Generic

Partial Public Class ConjointUtility

    ''' <summary>
    ''' The first dimension of bundles indexes bundles (columns) and the second indexes attributes
    ''' (rows), so the second length is expected to match dsgn.getNumAttributes.
    ''' </summary>
    Public Shared Function WriteBundles(ByVal applicationObject As Object, ByVal ws As Microsoft.Office.Interop.Excel.Worksheet, ByVal designRange As Microsoft.Office.Interop.Excel.Range, ByVal dsgn As StudyDesign, ByVal bundles(,) As String, ByVal writeToHidden As Boolean) As Microsoft.Office.Interop.Excel.Range
        Dim rng As Object
        Dim i, j, k As Integer

        'leave a cell below to enter the weights for the next cell
        Dim cellInactive As Object = CType(designRange.Offset(designRange.Rows.Count + 2, 0).Cells(1, 2), Microsoft.Office.Interop.Excel.Range)

        With cellInactive.Font
            .Size = 14
            .Italic = True
            .Bold = True
            .ColorIndex = 41
        End With
        cellInactive.Value = "Bundles"

        'only write columns for each attribute, in the order in which they are defined in the attribute list
        cellInactive.Offset(1, 0).Value = "Attribute levels for a full-profile, fractional design Conjoint study"
        cellInactive.Offset(1, 0).Font.ColorIndex = 48
        cellInactive.Offset(1, 0).Font.Bold = True

        cellInactive.Offset(2, 0).Value = "Attributes / Bundles"
        cellInactive.Offset(2, 0).Font.Bold = True

        'attributes on the rows
        cellInactive = cellInactive.Offset(3, 1)

        ' Spans the label column from the "Attributes / Bundles" header down to the last attribute
        ' row.
        rng = ws.Range(cellInactive.Offset(-1, -1), cellInactive.Offset(dsgn.getNumAttributes - 1, -1))
        rng.Interior.ColorIndex = 15 'gray
        rng.Interior.Pattern = Microsoft.Office.Interop.Excel.XlPattern.xlPatternSolid
        rng.BorderAround(Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous, Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin)

        ' Any error from setting inside borders is discarded so the remaining layout still gets
        ' written.
        Try
            With rng.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideHorizontal)
                .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
                .ColorIndex = Microsoft.Office.Interop.Excel.XlColorIndex.xlColorIndexAutomatic
            End With
        Catch ex As Exception
        End Try

        For j = 0 To dsgn.getNumAttributes - 1
            cellInactive.Offset(j, -1).Value = dsgn.getAttribute(j)
            cellInactive.Offset(j, -1).NumberFormat = "@"
            cellInactive.Offset(j, -1).VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter 'center align the text vertically
        Next

        'columns
        rng = ws.Range(cellInactive.Offset(-1, 0), cellInactive.Offset(-1, bundles.GetLength(0) - 1))
        rng.Interior.ColorIndex = 15 'gray
        rng.Interior.Pattern = Microsoft.Office.Interop.Excel.XlPattern.xlPatternSolid
        rng.BorderAround(Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous, Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin)

        Try
            With rng.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideVertical)
                .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
                .ColorIndex = Microsoft.Office.Interop.Excel.XlColorIndex.xlColorIndexAutomatic
            End With
        Catch ex As Exception
        End Try

        For j = 0 To bundles.GetLength(0) - 1
            ' Fixed sheet column 3 is column C, which lines up with the first bundle column only
            ' when the design range starts in column A.
            CType(ws.Columns(3 + j), Microsoft.Office.Interop.Excel.Range).ColumnWidth = 20
            cellInactive.Offset(-1, j).Value = "Bundle " & (j + 1).ToString
            ' Unlocked so the bundle headers stay editable if the sheet is protected.
            cellInactive.Offset(-1, j).Locked = False
            cellInactive.Offset(-1, j).Font.Bold = True
        Next

        rng = ws.Range(cellInactive.Offset(0, -1), cellInactive.Offset(dsgn.getNumAttributes - 1, -1))
        rng.RowHeight = 30

        For i = 0 To bundles.GetLength(0) - 1
            For k = 0 To bundles.GetLength(1) - 1
                ' Bundle i goes to column offset i and attribute k to row offset k, transposing
                ' the array onto the sheet.
                cellInactive.Offset(k, i).Value = bundles(i, k)
                cellInactive.Offset(k, i).WrapText = True
                cellInactive.Offset(k, i).NumberFormat = "@"
                cellInactive.Offset(k, i).VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter 'center align the text vertically
            Next
        Next

        rng = ws.Range(cellInactive, cellInactive.Offset(bundles.GetLength(1) - 1, bundles.GetLength(0) - 1))
        rng.BorderAround(Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous, Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin)
        Try
            With rng.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideVertical)
                .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
                .ColorIndex = Microsoft.Office.Interop.Excel.XlColorIndex.xlColorIndexAutomatic
            End With
        Catch ex As Exception
        End Try

        Try
            With rng.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideHorizontal)
                .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
                .ColorIndex = Microsoft.Office.Interop.Excel.XlColorIndex.xlColorIndexAutomatic
            End With
        Catch ex As Exception
        End Try

        ' Cells(1, 0) is one column left of the grid, in the label column. For example, with four
        ' attribute rows 10–13 the returned cell is in row 16, leaving rows 14 and 15 empty.
        cellInactive = CType(rng.Offset(rng.Rows.Count + 2, 0).Cells(1, 0), Microsoft.Office.Interop.Excel.Range)
        ' Extends the grid up one row and left one column, so the dashed frame and the hidden copy
        ' take in the labels and headers as well as the levels.
        rng = ws.Range(rng.Offset(-1, -1), rng)
        rng.BorderAround(Microsoft.Office.Interop.Excel.XlLineStyle.xlDash, Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium)

        If writeToHidden Then
            ConjointUtility.WriteRangeToHiddenSheet(applicationObject.ActiveWorkbook, "bundles", rng)
        End If

        Return cellInactive 'the location where the user must enter their ranking
    End Function

End Class
