' Adds a "Market Size" input block to the worksheet below the area drawn before it. It relies on
' state shared across the class: the anchor cell range and the counters iRow and iCol, which must
' still hold the previous area's position when FormatMarketSize starts, plus iItems, iVerFactors,
' iHorFactors, wks and cellRng. It moves the anchor down, writes a title, an instruction and a
' heading row of item names linked by formula to cells above, then a data row with default values
' or a prompt. Finally it borders the block and records its address in cellRng.sMarketSizes.
Option Strict Off
Option Explicit On

Imports CstmOffice = Microsoft.Office.Core
Imports Excel = Microsoft.Office.Interop.Excel
Imports WinForms = System.Windows.Forms
Imports GlobalSettings = ME4XL.clsMultipleEstimation
Imports inifile = ME4XL.usrProfile
Imports PwrPnt = Microsoft.Office.Interop.PowerPoint
Imports MEXLgui
Imports System.Drawing
Imports System.Math


Partial Public Class GEAnalysis

#Region "Class Member Functions"


    Private Sub FormatMarketSize()
        With Me
            Dim cellArea As Excel.Range
            Dim iCount As Integer
            Dim sAddress As String


            'put offset for other rows
            'put offset columns for other info
            range = range.Offset(iRow + iVerFactors + 3, iCol)
            ' Resets the counters because they now count rows and columns inside this block.
            iRow = 0
            iCol = 0

            Trace.WriteLine("       Creating Market Size area " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()

            .SetCell(CType(range, Microsoft.Office.Interop.Excel.Range), "Market Size", 14, TRUE, TRUE, 41, , , , Excel.XlHAlign.xlHAlignCenter)

            iRow = iRow + 1


            .SetCell(CType(range.Offset(iRow, iCol), Microsoft.Office.Interop.Excel.Range), "On a scale from 1 to 20, please enter market size for each item.", 10, TRUE, , 48, , , , Excel.XlHAlign.xlHAlignCenter)
            iRow = iRow + 1
            wks.Columns(range.Column).ColumnWidth = 14


            ' Writes an empty cell at the left end of the heading row, above the row label.
            .SetCell(CType(range.Offset(iRow, iCol), Microsoft.Office.Interop.Excel.Range), "", 10, TRUE, , 0, , TRUE, , Excel.XlHAlign.xlHAlignCenter)

            Trace.WriteLine("       formatting item headings " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()

            .FormatItemHeadings(wks.Range( _
                    range.Offset(iRow, iCol + 1), _
                    range.Offset(iRow, iCol + iItems)))
            ' Selects the single label cell of the data row and gives it a grey solid fill with a
            ' thin border.
            cellArea = wks.Range( _
                range.Offset(iRow + 1, iCol), _
                range.Offset(iRow + 1, iCol))
            With cellArea
                .Interior.ColorIndex = 15
                .Interior.Pattern = Excel.XlPattern.xlPatternSolid
                .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin, Excel.XlColorIndex.xlColorIndexAutomatic)
            End With


            Trace.WriteLine("       adding Item text of market size  " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()

            For iCount = 0 To (iItems - 1)
                With range.Offset(iRow, iCol + iCount + 1)
                    ' Points back to the item-name cell in the same column, iVerFactors +
                    ' iHorFactors + 8 rows above the anchor; with iVerFactors = 3 and iHorFactors
                    ' = 2 that is 13 rows up.
                    sAddress = CType(range.Offset(-(iVerFactors + iHorFactors + 6 + 2), iCol + iCount + 1).Address(, , Excel.XlReferenceStyle.xlA1), String)
                    ' Removing "$" makes the reference relative, so the formula becomes, for
                    ' example, =IF(B5<>"",B5,"") and shows the item name or stays blank.
                    sAddress = sAddress.Replace("$", "")
                    .Formula = "=IF(" & sAddress & "<>""""," & sAddress & ","""")"
                    .Font.Size = 10
                    .Font.Bold = False
                    .Font.Italic = False
                    .Font.ColorIndex = 0
                    .Locked = TRUE
                    .WrapText = TRUE
                    .HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    .VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                End With
            Next iCount
            .SetCell(CType(range.Offset(iRow + 1, iCol), Microsoft.Office.Interop.Excel.Range), "Market Size", 10, TRUE, False, 0, , TRUE, , Excel.XlHAlign.xlHAlignCenter)
            .FormatMarketSizeDataArea(wks.Range(range.Offset(iRow + 1, iCol + 1), _
                range.Offset(iRow + 1, iCol + iItems)))
            'format the market size area
            .SetCell(CType(wks.Range(range.Offset(iRow + 1, iCol + 1), _
                range.Offset(iRow + 1, iCol + iItems)), Microsoft.Office.Interop.Excel.Range), "", 10, , , , , TRUE, Excel.XlHAlign.xlHAlignCenter, Excel.XlHAlign.xlHAlignCenter)
            ' With only the simple template form present, just the first item cell gets a prompt
            ' text; in every other case each item cell starts at the value 10.
            If IsNothing(frmIATmpl) And Not (IsNothing(frmSimpleTmpl)) Then
                .SetCell(CType(range.Offset(iRow + 1, iCol + 1), Microsoft.Office.Interop.Excel.Range), "Enter market size here (1-20)", 10, , , , , TRUE, Excel.XlHAlign.xlHAlignCenter, Excel.XlHAlign.xlHAlignCenter)
            Else
                .SetCell(CType(wks.Range(range.Offset(iRow + 1, iCol + 1), _
                                range.Offset(iRow + 1, iCol + iItems)), Microsoft.Office.Interop.Excel.Range), "10", 10, , , , , TRUE, Excel.XlHAlign.xlHAlignCenter, Excel.XlHAlign.xlHAlignCenter)
            End If

            ' Draws a dashed medium border around the heading and data rows across all items.
            With wks.Range( _
                    range.Offset(iRow, iCol + 1), _
                    range.Offset(iRow + 1, iCol + iItems))
                .BorderAround(Excel.XlLineStyle.xlDash, Excel.XlBorderWeight.xlMedium)
            End With

            ' Saves the sheet-qualified address of the heading and data rows so other code can
            ' find the market size values.
            cellRng.sMarketSizes = "''" & wks.Name & "'!" & wks.Range( _
                range.Offset(iRow, iCol + 1), _
                range.Offset(iRow + 1, iCol + iItems)).Address

        End With

    End Sub


#End Region


End Class
