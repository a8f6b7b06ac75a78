' Draws a titled grid block on an Excel worksheet through late-bound COM calls. The top-left cell
' holds a bold title, with a grey, wrapped, centred header row to its right. A grey row-heading
' column runs below it, and a bordered data area fills the rest. Each region is formatted as its
' own Range in turn, and trace lines timestamp the phases.
#Region "Imports"
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System
Imports System.Diagnostics
Imports System.Drawing
Imports System.Runtime.InteropServices.Marshal
Imports System.Windows.Forms
Imports ToolblockArguments

#End Region

Partial Public Class Positioning


    ''' <summary>
    ''' numRows and numCols count cells beyond the title cell, so the block spans numRows+1 rows and
    ''' numCols+1 columns; e.g. startRow 2, startCol 3, numRows 4, numCols 2 covers C2:E6.
    ''' </summary>
    Public Sub FormatSubGrid(ByRef wks As Object, _
                             ByVal startRow As Integer, _
                             ByVal startCol As Integer, _
                             ByVal numRows As Integer, _
                             ByVal numCols As Integer, _
                             ByVal title1 As String)
        Dim dR As Object
        wks.Cells(startRow, startCol).Value = title1
        wks.Cells(startRow, startCol).Font.Bold = True
        ' Shades, centres and wraps the whole top row, title cell included, so the header labels
        ' share one look.
        dR = wks.Range(wks.Cells(startRow, startCol), _
                       wks.Cells(startRow, startCol + numCols))
        dR.Interior.ColorIndex = 15
        dR.Interior.Pattern = XlPattern.xlPatternSolid
        dR.BorderAround(XlLineStyle.xlContinuous, _
                        XlBorderWeight.xlThin)
        dR.HorizontalAlignment = XlHAlign.xlHAlignCenter
        dR.VerticalAlignment = XlVAlign.xlVAlignCenter
        dR.WrapText = True
        ' Narrows to the header cells right of the title so the box and dividers frame only the
        ' column headers.
        dR = wks.Range(wks.Cells(startRow, startCol + 1), _
                       wks.Cells(startRow, startCol + numCols))
        dR.BorderAround(XlLineStyle.xlContinuous, _
                        XlBorderWeight.xlThin)
        ' A one-column header has no inner vertical edge, so the dividers are skipped.
        If numCols > 1 Then

            With dR.Borders(XlBordersIndex.xlInsideVertical)
                .LineStyle = XlLineStyle.xlContinuous
                .Weight = XlBorderWeight.xlThin
                .ColorIndex = XlColorIndex.xlColorIndexAutomatic
            End With
        End If
        Trace.WriteLine("       formatting row headings" & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        ' Shades the first column from the title down to the last data row; its top cell is the
        ' same title cell shaded above.
        dR = wks.Range(wks.Cells(startRow, startCol), _
                       wks.Cells(startRow + numRows, startCol))
        dR.Interior.ColorIndex = 15
        dR.Interior.Pattern = XlPattern.xlPatternSolid
        dR.BorderAround(XlLineStyle.xlContinuous, _
                        XlBorderWeight.xlThin)
        dR.VerticalAlignment = XlVAlign.xlVAlignCenter


        If numRows > 1 Then

            With dR.Borders(XlBordersIndex.xlInsideHorizontal)
                .LineStyle = XlLineStyle.xlContinuous
                .Weight = XlBorderWeight.xlThin
                .ColorIndex = XlColorIndex.xlColorIndexAutomatic
            End With
        End If

        'end of key formattings
        Trace.WriteLine("       formatting grid data area " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        ' Offsetting both corners by one keeps the header row and heading column out of the data
        ' area.
        dR = wks.Range(wks.Cells(startRow + 1, startCol + 1), _
                       wks.Cells(startRow + numRows, startCol + numCols))
        dR.VerticalAlignment = XlVAlign.xlVAlignCenter
        dR.BorderAround(XlLineStyle.xlContinuous, _
                        XlBorderWeight.xlThin)
        If numCols > 1 Then

            With dR.Borders(XlBordersIndex.xlInsideVertical)
                .LineStyle = XlLineStyle.xlContinuous
                .Weight = XlBorderWeight.xlThin
                .ColorIndex = XlColorIndex.xlColorIndexAutomatic
            End With

        End If
        ' With one data row there is no inner horizontal edge to draw.
        If numRows > 1 Then

            With dR.Borders(XlBordersIndex.xlInsideHorizontal)
                .LineStyle = XlLineStyle.xlContinuous
                .Weight = XlBorderWeight.xlThin
                .ColorIndex = XlColorIndex.xlColorIndexAutomatic
            End With
        End If


    End Sub
End Class
