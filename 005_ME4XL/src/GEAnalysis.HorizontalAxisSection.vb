' Builds the horizontal-axis block of the template worksheet, starting at cell B2. The class-level
' cursor iRow/iCol moves down the sheet as text is written, and every later range is an offset
' from B2 at that cursor. The intro lines appear only when neither template form exists, and the
' prompts and label text depend on frmIATmpl and frmSimpleTmpl. Helper calls then lay out item
' headings, factor headings, weights and data areas sized by iItems, iHorFactors and iWeights. The
' method ends by storing the sheet-qualified addresses of the ratings and weights blocks in
' cellRng.
Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop.Excel

Partial Public Class GEAnalysis
    Private Sub FormatHorFactors()
        '**************************************************************************
        'Purpose:   This method formats the Horizontal factors
        '                   (columns)
        'Inputs:        none
        'Output:        none
        '**************************************************************************

        Dim sString As String

        ' The cursor is reset here, so the whole block is placed relative to B2 no matter what was
        ' written before.
        iRow = 0
        iCol = 0
        sString = "    Starting to write actual template"
        ' Each progress message gets a timestamp in hours, minutes, seconds and ten-thousandths of
        ' a second.
        Trace.WriteLine(sString & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()


        range = wks.Range("B2")
        'Format the horizontal factors header
        sString = "       Creating Horizontal Axis area"
        Trace.WriteLine(sString & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        ' The intro is written only when both forms are Nothing. Its three lines plus one blank
        ' row leave iRow at 4, so the header lands on B6, the instructions on B7 and the axis
        ' label on B8.
        If IsNothing(frmIATmpl) And IsNothing(frmSimpleTmpl) Then
            'Set intro information until GE10 box
            SetCell(range.Offset(iRow, iCol), _
                "A copy of the data used to run the GE/McKinsey analysis is provided here for your convenience.", _
                10, True, , , , , XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter)
            iRow = iRow + 1
            SetCell(range.Offset(iRow, iCol), "Updating the data here will NOT update the charts.", _
                10, True, , , , , XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter)
            iRow = iRow + 1
            SetCell(range.Offset(iRow, iCol), _
                "Workbook generated on " & Date.Now.ToLongDateString & " " & Date.Now.ToLongTimeString(), _
                8, True, , 16, , , XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter)

            iRow = iRow + 2
        End If
        SetCell(range.Offset(iRow, iCol), "Horizontal Axis (ratings, weights)", _
        14, True, True, 41, , , XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter)
        ' Without frmIATmpl, generic wording and a placeholder label are written. Otherwise, the
        ' item type and the factor label are read from that form's text boxes.
        If IsNothing(frmIATmpl) Then
            iRow = iRow + 1
            SetCell(range.Offset(iRow, iCol), "On a scale from 1 to 5, rate items on each factor, and weight the importance of each factor.", _
                10, True, , 48, , , XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter)
            iRow = iRow + 1
            'Enter Horizontal factor header
            With wks.Columns(range.Column)
                .ColumnWidth = 14
            End With
            SetCell(range.Offset(iRow, iCol), "Enter horizontal axis label here", _
                10, True, , 0, , True, XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter)
        Else
            iRow = iRow + 1
            SetCell(range.Offset(iRow, iCol), "On a scale from 1 to 5, rate " & _
                frmIATmpl.SelItems.txt_ItemType.Text.Trim & _
                " on each factor, and weight the importance of each factor.", _
                10, True, , 48, , , XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter)
            iRow = iRow + 1
            'Enter Horizontal factor header
            With wks.Columns(range.Column)
                .ColumnWidth = 14
            End With
            SetCell(range.Offset(iRow, iCol), frmIATmpl.SelHorFactors.txt_Item.Text.Trim, _
                10, True, , 0, , True, XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter)
        End If

        'Format Item headings
        sString = "       formatting Item headings "
        Trace.WriteLine(sString & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        ' The item headings span the label row, from the label column across iItems columns to its
        ' right.
        FormatItemHeadings(wks.Range(range.Offset(iRow, iCol), range.Offset(iRow, iCol + iItems)))
        'Format the factors headings
        sString = "       formatting horizontal factor headings "
        Trace.WriteLine(sString & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        ' The factor headings run down the label column for iHorFactors rows below the label.
        FormatFactorsHeadings(wks.Range(range.Offset(iRow, iCol), range.Offset(iRow + iHorFactors, iCol)))

        'Narrow the column between the data area and the weights
        With wks.Columns(range.Offset(iRow, iCol + iItems + 1).Column)
            ' This narrows the spacer column at offset iItems+1. For example, with iItems=3 the
            ' ratings cells are C:E, F is the spacer and the weights start at G.
            .ColumnWidth = 2
        End With

        'format and add text in horizontal axis weight column for x,y,weight and item name
        sString = "       formatting and adding text of horizontal axis weight headings "
        Trace.WriteLine(sString & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        FormatWeightsHeadings()
        AddWeightText()

        'Format the horizontal axis weight data area
        FormatWeightDataArea(wks.Range( _
            range.Offset(iRow + 1, iCol + iItems + 2), range.Offset(iRow + iHorFactors, iCol + iItems + 1 + iWeights)))

        'Format the horizontal axis weight cells
        SetCell(wks.Range( _
            range.Offset(iRow + 1, iCol + iItems + 2), range.Offset(iRow + iHorFactors, iCol + iItems + 1 + iWeights)), "", _
            10, False, , 0, , True, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter)

        'Format GE10 Weight cell 
        If IsNothing(frmIATmpl) And Not IsNothing(frmSimpleTmpl) Then
            ' For the simple template, only the top-left weight cell gets a prompt, and the rest
            ' of the weight area stays blank from the previous step.
            SetCell(range.Offset(iRow + 1, iCol + iItems + 2), "Enter weight here (1-5)", _
                10, False, , 0, , True, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter)
        Else
            ' In every other case, each weight cell is filled with 5. With iWeights=1 and
            ' iHorFactors=4, that is four cells in one column.
            SetCell(wks.Range( _
                range.Offset(iRow + 1, iCol + iItems + 2), range.Offset(iRow + iHorFactors, iCol + iItems + 1 + iWeights)), "5", _
                10, False, , 0, , True, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter)
        End If

        'add Items text of horizontal axis
        sString = "       adding Item text of horizontal axis  "
        Trace.WriteLine(sString & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        AddItemsText(False)

        'add Horizontal Factors(Factors) text
        sString = "       adding Horizontal Factors text  "
        Trace.WriteLine(sString & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        AddHorFactorsText()

        'Format the data area
        FormatDataArea(wks.Range( _
            range.Offset(iRow + 1, iCol + 1), range.Offset(iRow + iHorFactors, iCol + iItems)))

        'Format the interaction cell area
        SetCell(wks.Range( _
            range.Offset(iRow + 1, iCol + 1), range.Offset(iRow + iHorFactors, iCol + iItems)), "", _
            10, False, , 0, , True, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter)

        ' For the simple template, the rating prompt is written across the first two item cells of
        ' the first factor row.
        If IsNothing(frmIATmpl) And Not IsNothing(frmSimpleTmpl) Then
            'Format Ratings Interaction cell
            SetCell(wks.Range( _
                range.Offset(iRow + 1, iCol + 1), range.Offset(iRow + 1, iCol + 2)), "Enter rating here (1-5)", _
                10, False, , 0, , True, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter)
        End If

        'Format Ratings data area
        'with a border around
        wks.Range(range.Offset(iRow, iCol), range.Offset(iRow + iHorFactors, iCol + iItems)).BorderAround( _
            XlLineStyle.xlDash, XlBorderWeight.xlMedium)
        ' The stored ratings address starts at the label row and label column, so it covers both
        ' sets of headings. With iItems=3 and iHorFactors=4 from B8, it spans B8:E12.
        cellRng.sHorizontalRatings = "''" & wks.Name & "'!" & _
            wks.Range(range.Offset(iRow, iCol), range.Offset(iRow + iHorFactors, iCol + iItems)).Address

        'Format Weights data area with a border around
        wks.Range(range.Offset(iRow, iCol + iItems + 2), range.Offset(iRow + iHorFactors, iCol + iItems + 1 + iWeights)).BorderAround( _
            XlLineStyle.xlDash, XlBorderWeight.xlMedium)
        ' The weights address uses the same rows as the ratings block, starting at offset iItems+2
        ' and running iWeights columns wide.
        cellRng.sHorizontalWeights = "''" & wks.Name & "'!" & _
            wks.Range(range.Offset(iRow, iCol + iItems + 2), range.Offset(iRow + iHorFactors, iCol + iItems + 1 + iWeights)).Address

        ' The label cell's alignment is set last, after the helper formatting and border calls, so
        ' these are the values the label cell keeps.
        range.Offset(iRow, iCol).HorizontalAlignment = XlHAlign.xlHAlignCenter
        range.Offset(iRow, iCol).VerticalAlignment = XlVAlign.xlVAlignCenter
    End Sub

End Class
