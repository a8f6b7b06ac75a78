' Builds a respondents' ratings table on a worksheet at a given anchor cell. It writes a styled
' title and instructions, a shaded column of respondent labels, a shaded header row of bundle
' labels, and a bordered grid with one row per respondent and one column per bundle. The finished
' table is then either passed to WriteRangeToHiddenSheet with the name "ratings" or filled in
' place from ratingsData, never both.
Option Explicit On

Partial Public Class ConjointUtility

    ''' <summary>
    ''' Only the first dimension of bundles is used, as the bundle count. ratingsData is read from
    ''' index zero, with row i for respondent i and column j for bundle j.
    ''' </summary>
    Public Shared Sub WriteRatings(ByVal applicationObject As Object, ByVal ws As Microsoft.Office.Interop.Excel.Worksheet, ByVal OutputRange As Microsoft.Office.Interop.Excel.Range, ByVal numResp As Integer, ByVal bundles(,) As String, ByVal ratingsData As Double(,), ByVal writeToHidden As Boolean, ByVal hasRespondents As Boolean, ByRef respIds As String())

        If ws Is Nothing Then Throw New ArgumentNullException("ws")
        If OutputRange Is Nothing Then Throw New ArgumentNullException("OutputRange")

        With OutputRange.Font
            .Size = 14
            .Italic = True
            .Bold = True
            .ColorIndex = 41
        End With
        OutputRange.Value = "Respondents' Ratings"
        OutputRange.Offset(1, 0).Value = "Respondents' ratings for each bundle (use consistent scale, e.g., between 0 and 100)"
        OutputRange.Offset(1, 0).Font.ColorIndex = 48
        OutputRange.Offset(1, 0).Font.Bold = True
        OutputRange.Offset(2, 0).Value = "Respondents / Ratings"
        OutputRange.Offset(2, 0).Font.Bold = True

        Dim a As Object
        Dim b As Object
        Dim i As Integer
        Dim j As Integer

        'set shading and borders: respondent labels
        OutputRange = OutputRange.Offset(3, 1)
        ' OutputRange now points at the first data cell, three rows down and one column right. For
        ' an anchor at B2, data starts at C5, so this range runs from the header cell B4 down
        ' label column B.
        b = ws.Range( _
            OutputRange.Offset(-1, -1), OutputRange.Offset(numResp - 1, -1))
        With b

            .Interior.ColorIndex = 15
            .Interior.Pattern = Microsoft.Office.Interop.Excel.XlPattern.xlPatternSolid
            .BorderAround(Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous, Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin)
            ' Any SystemException from setting the inside borders is swallowed, so formatting
            ' carries on.
            Try
                With .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideHorizontal)
                    .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                    .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
                    .ColorIndex = Microsoft.Office.Interop.Excel.XlColorIndex.xlColorIndexAutomatic
                End With
            Catch ex As SystemException
            End Try
        End With

        'write label for each respondent
        If hasRespondents Then
            ' Each index of respIds is used directly as a row offset, so a zero-based array puts
            ' its first id on the first data row. The array length, not numResp, decides how many
            ' labels are written.
            For i = LBound(respIds) To UBound(respIds)
                OutputRange.Offset(i, -1).Value = respIds(i)
            Next
        Else
            For i = 0 To numResp - 1
                OutputRange.Offset(i, -1).Value = "Respondent " & (i + 1).ToString()
            Next
        End If

        b = ws.Range( _
            OutputRange.Offset(-1, 0), _
            OutputRange.Offset(-1, bundles.GetLength(0) - 1))
        With b

            .Interior.ColorIndex = 15
            .Interior.Pattern = Microsoft.Office.Interop.Excel.XlPattern.xlPatternSolid
            .BorderAround(Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous, Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin)
            Try
                With .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideVertical)
                    .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                    .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
                    .ColorIndex = Microsoft.Office.Interop.Excel.XlColorIndex.xlColorIndexAutomatic
                End With
            Catch ex As SystemException
            End Try
        End With

        'write label for each bundle
        For i = 0 To bundles.GetLength(0) - 1
            ' Widths are set on sheet columns from column 3 onward whatever the anchor, so they
            ' line up with the bundle columns only when the anchor is in column B.
            CType(ws.Columns(3 + i), Microsoft.Office.Interop.Excel.Range).ColumnWidth = 14
            OutputRange.Offset(-1, i).Value = "Bundle " & (i + 1).ToString()
            ' Unlocked header cells stay editable when the sheet is protected.
            OutputRange.Offset(-1, i).Locked = False
            OutputRange.Offset(-1, i).Font.Bold = True
        Next

        'create borders around the ratings data
        b = ws.Range( _
            OutputRange, _
            OutputRange.Offset(numResp - 1, bundles.GetLength(0) - 1))
        With b

            .BorderAround(Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous, Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin)

            Try
                With .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideVertical)
                    .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                    .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
                    .ColorIndex = Microsoft.Office.Interop.Excel.XlColorIndex.xlColorIndexAutomatic
                End With
            Catch ex As SystemException
            End Try

            Try
                With .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideHorizontal)
                    .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
                End With
            Catch ex As SystemException
            End Try

            ' Shifting the data block up and left by one and spanning to the block covers the
            ' whole table, labels and headers included. After that, b becomes the header row plus
            ' the data.
            a = ws.Range(.Offset(-1, -1), b)
            b = ws.Range(.Offset(-1, 0), b)
            a.BorderAround(Microsoft.Office.Interop.Excel.XlLineStyle.xlDash, Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium)

            If writeToHidden Then
                WriteRangeToHiddenSheet(applicationObject.ActiveWorkbook, "ratings", a)
            End If

        End With

        ' ratingsData is ignored when writeToHidden is True.
        If Not writeToHidden Then
            For i = 0 To UBound(ratingsData, 1)
                For j = 0 To UBound(ratingsData, 2)
                    ' Row 1 of b is the bundle header row, hence the second +1. For example,
                    ' ratingsData(0,0) lands in b.Cells(2,1), the first data cell.
                    b.Cells(i + 1 + 1, j + 1).Value2 = ratingsData(i, j)
                Next
            Next
        End If

    End Sub

End Class
