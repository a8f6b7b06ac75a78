' Builds the "Vertical Axis" block of the analysis sheet directly below the horizontal-factor
' section, using the shared range, iRow and iCol cursor left by earlier steps. It writes a title,
' an instruction line and an axis-label cell, then a grid with factor names down the label column
' and items across. Weight columns sit to the right of the grid after one spacer column. Item and
' weight headings are formulas that mirror the cells iHorFactors+3 rows above the anchor. The
' finished ratings and weights addresses are stored in cellRng for later use.
Imports PLUS = PLUSPlugin
Imports Microsoft.Office
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Conjoint
Imports MathFuncs


Partial Public Class GEAnalysis


    Private Sub FormatVerFactors()

        ' The anchor moves from its current position by the rows and columns the previous section
        ' used, so this must run after that section has set iRow, iCol and iHorFactors.
        range = range.Offset(iRow + iHorFactors + 3, iCol) ' cells with text heading Vertical Axis (ratings, weights)

        ' Offsets below are relative to the new anchor, so the cursor restarts at zero.
        iRow = 0
        iCol = 0
        Trace.WriteLine("       Creating Vertical Axis area " & Now.ToString("H:mm:ss:ffff")) : Trace.Flush()
        SetCell(range, "Vertical Axis (ratings, weights)", 14, True, True, 41, False, False, XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter)
        ' Without frmIATmpl the instruction and label are generic placeholders; otherwise they
        ' take the item type and the label from the template form.
        If IsNothing(frmIATmpl) Then
            iRow += 1
            SetCell(range.Offset(iRow, iCol), "On a scale from 1 to 5, rate items on each factor, and weight the importance of each factor.", 10, True, False, 48, False, False, XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter)

            iRow += 1
            SetCell(range.Offset(iRow, iCol), "Enter vertical axis label here", 10, True, False, 0, False, True, XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter)
        Else
            iRow += 1
            SetCell(range.Offset(iRow, iCol), "On a scale from 1 to 5, rate " & frmIATmpl.SelItems.txt_ItemType.Text.Trim & " on each factor, and weight the importance of each factor.", 10, True, False, 48, False, False, XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter)

            iRow += 1
            SetCell(range.Offset(iRow, iCol), frmIATmpl.SelVerFactors.txt_Item.Text.Trim, 10, True, False, 0, False, True, XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter)
        End If
        Trace.WriteLine("       formatting Item headings " & Now.ToString("H:mm:ss:ffff")) : Trace.Flush()
        ' The axis-label cell is the shared corner: item headings run iItems columns to its right
        ' and factor headings run iVerFactors rows below it.
        FormatItemHeadings(wks.Range(range.Offset(iRow, iCol), range.Offset(iRow, iCol + iItems)))
        Trace.WriteLine("       formatting vertical factor headings " & Now.ToString("H:mm:ss:ffff")) : Trace.Flush()
        FormatFactorsHeadings(wks.Range(range.Offset(iRow, iCol), range.Offset(iRow + iVerFactors, iCol)))

        Trace.WriteLine("       formatting and adding text of vertical axis weight headings " & Now.ToString("H:mm:ss:ffff")) : Trace.Flush()
        Dim iW As Integer
        Dim sAddress As String
        Dim objItem As Object

        FormatWeightsHeadings()

        For iW = 0 To iWeights - 1

            ' Weights start two columns past the last item, leaving one spacer column. For
            ' example, with iItems=3 and iWeights=2, items fill columns 1–3, column 4 is blank,
            ' and weights fill columns 5–6, matching iCol+iItems+1+iWeights=6.
            objItem = range.Offset(iRow, iCol + iItems + iW + 2)
            sAddress = range.Offset(-(iHorFactors + 3), iCol + iItems + iW + 2).Address(, , XlReferenceStyle.xlA1)
            ' Removing the dollar signs makes the reference relative, and the IF shows a blank
            ' rather than 0 when the source cell is empty.
            sAddress = sAddress.Replace("$", "")
            objItem.Formula = "=IF(" & sAddress & "<>""""," & sAddress & ",""" & """)"

            objItem.Font.Size = 10
            objItem.Font.Bold = False
            objItem.Font.Italic = False
            objItem.Font.ColorIndex = 0

            objItem.Locked = True
            objItem.WrapText = True
            objItem.HorizontalAlignment = XlHAlign.xlHAlignCenter
            objItem.VerticalAlignment = XlVAlign.xlVAlignCenter

            ' The late-bound cell reference is cleared before the next iteration fetches a new
            ' one.
            objItem = Nothing
        Next iW

        FormatWeightDataArea(wks.Range(range.Offset(iRow + 1, iCol + iItems + 2), range.Offset(iRow + iVerFactors, iCol + iItems + 1 + iWeights)))
        ' The weight cells are emptied and formatted before the defaults below are written into
        ' them.
        SetCell(wks.Range(range.Offset(iRow + 1, iCol + iItems + 2), range.Offset(iRow + iVerFactors, iCol + iItems + 1 + iWeights)), "", 10, False, False, 0, False, True, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter)

        ' In the simple-template case, only the first weight cell gets a prompt. In every other
        ' case, each weight cell is prefilled with 5.
        If IsNothing(frmIATmpl) And (Not IsNothing(frmSimpleTmpl)) Then ' enter weights as text
            SetCell(range.Offset(iRow + 1, iCol + iItems + 2), "Enter weight here (1-5)", 10, False, False, 0, False, True, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter)
        Else
            SetCell(wks.Range(range.Offset(iRow + 1, iCol + iItems + 2), range.Offset(iRow + iVerFactors, iCol + iItems + 1 + iWeights)), "5", 10, False, False, 0, False, True, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter) ' should be locked and light yellow
        End If

        Trace.WriteLine("       adding Item text of vertical axis  " & Now.ToString("H:mm:ss:ffff")) : Trace.Flush()
        For iI As Integer = 0 To iItems - 1

            Dim objI As Object = range.Offset(iRow, iCol + iI + 1)
            ' Item headings use the same mirroring formula as the weight headings, taken from the
            ' matching column above.
            sAddress = range.Offset(-(iHorFactors + 3), iCol + iI + 1).Address(, , XlReferenceStyle.xlA1)
            sAddress = sAddress.Replace("$", "")
            objI.Formula = "=IF(" & sAddress & "<>""""," & sAddress & ",""" & """)"


            objI.Font.Size = 10
            objI.Font.Bold = False
            objI.Font.Italic = False
            objI.Font.ColorIndex = 0

            objI.Locked = True
            objI.WrapText = True
            objI.HorizontalAlignment = XlHAlign.xlHAlignCenter
            objI.VerticalAlignment = XlVAlign.xlVAlignCenter

            objI = Nothing
        Next iI

        Trace.WriteLine("       adding Vertical Factors text  " & Now.ToString("H:mm:ss:ffff")) : Trace.Flush()
        AddVerFactorsText()

        FormatDataArea(wks.Range(range.Offset(iRow + 1, iCol + 1), range.Offset(iRow + iVerFactors, iCol + iItems)))

        SetCell(wks.Range(range.Offset(iRow + 1, iCol + 1), range.Offset(iRow + iVerFactors, iCol + iItems)), "", 10, False, False, 0, False, True, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter)

        If IsNothing(frmIATmpl) And (Not IsNothing(frmSimpleTmpl)) Then
            ' The rating prompt spans the first two item cells of the first factor row.
            Dim rngRating As Excel.Range = wks.Range(range.Offset(iRow + 1, iCol + 1), range.Offset(iRow + 1, iCol + 2))
            SetCell(rngRating, "Enter rating here (1-5)", 10, False, False, 0, False, True, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter)
        End If

        ' The dashed border encloses the label cell, the headings and the ratings grid, covering
        ' rows iRow to iRow+iVerFactors.
        With wks.Range(range.Offset(iRow, iCol), range.Offset(iRow + iVerFactors, iCol + iItems))
            .BorderAround(XlLineStyle.xlDash, XlBorderWeight.xlMedium)
        End With

        ' The stored address includes the heading row and the factor column, not only the data
        ' cells.
        cellRng.sVerticalRatings = "''" & wks.Name & "'!" & wks.Range(range.Offset(iRow, iCol), range.Offset(iRow + iVerFactors, iCol + iItems)).Address
        wks.Range(range.Offset(iRow, iCol + iItems + 2), range.Offset(iRow + iVerFactors, iCol + iItems + 1 + iWeights)).BorderAround(XlLineStyle.xlDash, XlBorderWeight.xlMedium)
        cellRng.sVerticalWeights = "''" & wks.Name & "'!" & wks.Range(range.Offset(iRow, iCol + iItems + 2), range.Offset(iRow + iVerFactors, iCol + iItems + 1 + iWeights)).Address

        ' The corner cell falls inside both heading ranges formatted above, so its alignment is
        ' set last and it ends up centered.
        range.Offset(iRow, iCol).HorizontalAlignment = XlHAlign.xlHAlignCenter
        range.Offset(iRow, iCol).VerticalAlignment = XlVAlign.xlVAlignCenter
    End Sub


End Class
