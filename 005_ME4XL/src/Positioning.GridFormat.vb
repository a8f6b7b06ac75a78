' Lays out a labelled grid on an Excel worksheet that is passed in as a late-bound Object. An
' optional title and subtitle go above a header row, and each later position is offset from
' startRow, startCol and st_rows. A shaded heading row and a shaded heading column meet at a
' corner cell that holds the axis labels. A bordered data block of numRows by numCols cells fills
' the space below and to the right of them.
Imports Microsoft.Office.Interop

Partial Public Class Positioning
#Region "Private subroutines called internally"
    ''' <summary>
    ''' With startRow=1, startCol=1, st_rows=0, numRows=3 and numCols=2, the title goes in A1, the
    ''' subtitle in A2 and the header row in A3:C3. The row headings fill A3:A6 and the data area is
    ''' B4:C6.
    ''' </summary>
    Public Sub FormatGrid(ByRef wks As Object, ByVal startRow As Integer, ByVal startCol As Integer, ByVal numRows As Integer, ByVal numCols As Integer, ByVal title1 As String, ByVal subtitle As String, ByVal st_rows As Integer, ByVal rowlabel As String, ByVal collabel As String)
        Dim row_index As Integer

        ' In Visual Basic a Nothing string compares equal to "", so the first test already skips a
        ' missing title.
        If Not (title1 = "" Or IsNothing(title1)) Then
            'this was designed to overwrite existing content.



            wks.Cells(startRow, startCol).Value = title1

            With wks.Cells(startRow, startCol).Font

                .Size = 14
                .Italic = True
                .Bold = True
                .ColorIndex = 41

            End With


        End If
        If Not (subtitle = "" Or IsNothing(subtitle)) Then
            'this was designed to overwrite existing content.





            wks.Cells(startRow + 1, startCol).Value = subtitle
            wks.Cells(startRow + 1, startCol).Font.Bold = True
            wks.Cells(startRow + 1, startCol).Font.ColorIndex = 48
            ' The loop runs st_rows+1 times, writing the subtitle into column startCol from row
            ' startRow+1 through startRow+1+st_rows.
            For row_index = 0 To st_rows
                wks.Cells(startRow + 1 + row_index, startCol).Value = subtitle
                wks.Cells(startRow + 1 + row_index, startCol).Font.Bold = True
                wks.Cells(startRow + 1 + row_index, startCol).Font.ColorIndex = 48
            Next
        End If

        ' The header row sits one row below the last subtitle row. Only a Nothing collabel drops
        ' the prefix, so an empty collabel still produces " / " before rowlabel.
        If collabel Is Nothing Then
            wks.Cells(startRow + 2 + st_rows, startCol).Value = rowlabel
        Else
            wks.Cells(startRow + 2 + st_rows, startCol).Value = collabel + " / " + rowlabel
        End If

        wks.Cells(startRow + 2 + st_rows, startCol).Font.Bold = True


        Trace.WriteLine("       formatting column headings" + Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        ' This spans numCols+1 cells: the corner label cell plus one cell per column heading.
        With wks.Range(wks.Cells(startRow + 2 + st_rows, startCol), wks.Cells(startRow + 2 + st_rows, startCol + numCols))

            .Interior.ColorIndex = 15
            .Interior.Pattern = Excel.XlPattern.xlPatternSolid
            .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
            .HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            .VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            .WrapText = True

        End With

        ' The corner is excluded, so the column headings get their own outline. Inside vertical
        ' borders exist only when the range has more than one cell, hence the numCols check.
        With wks.Range(wks.Cells(startRow + 2 + st_rows, startCol + 1), wks.Cells(startRow + 2 + st_rows, startCol + numCols))

            .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)

            If numCols > 1 Then
                With .Borders(Excel.XlBordersIndex.xlInsideVertical)
                    .LineStyle = Excel.XlLineStyle.xlContinuous
                    .Weight = Excel.XlBorderWeight.xlThin
                    .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
                End With
            End If

        End With
        Trace.WriteLine("       formatting row headings" + Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        ' This spans numRows+1 cells, starting at the corner label cell and running down through
        ' each row heading.
        With wks.Range(wks.Cells(startRow + 2 + st_rows, startCol), wks.Cells(startRow + 2 + st_rows + numRows, startCol))

            .Interior.ColorIndex = 15
            .Interior.Pattern = Excel.XlPattern.xlPatternSolid
            .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
            .VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            If numRows > 1 Then
                With .Borders(Excel.XlBordersIndex.xlInsideHorizontal)
                    .LineStyle = Excel.XlLineStyle.xlContinuous
                    .Weight = Excel.XlBorderWeight.xlThin
                    .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
                End With
            End If

        End With

        Trace.WriteLine("       formatting grid data area " + Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        ' The data block starts one row below the header row and one column right of the row
        ' headings, so it covers exactly numRows by numCols cells.
        With wks.Range(wks.Cells(startRow + 3 + st_rows, startCol + 1), wks.Cells(startRow + 2 + st_rows + numRows, startCol + numCols))

            .VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
            If numCols > 1 Then
                With .Borders(Excel.XlBordersIndex.xlInsideVertical)
                    .LineStyle = Excel.XlLineStyle.xlContinuous
                    .Weight = Excel.XlBorderWeight.xlThin
                    .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
                End With
            End If
            If numRows > 1 Then
                With .Borders(Excel.XlBordersIndex.xlInsideHorizontal)
                    .LineStyle = Excel.XlLineStyle.xlContinuous
                    .Weight = Excel.XlBorderWeight.xlThin
                    .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
                End With
            End If
        End With
    End Sub

#End Region


End Class
