Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Partial Public Class ConjointUtility

    ' Given a place to write (worksheet) and starting location on worksheet, writes up template for StudyDesign study to that location
    Public Shared Function WriteStudyDesignTemplate(applicationObject As Object _
                                           , sheet As Worksheet _
                                           , study As StudyDesign _
                                           , maxLevels As Integer _
                                           , startingRow As Integer _
                                           , useOrdering As Boolean _
                                           , writeToHidden As Boolean) As Object

        sheet.Columns("A:A").ColumnWidth = 2 'make the first column small (furthest left)
        sheet.Columns("B:B").ColumnWidth = 20
        Dim workRange As Object
        Dim attrIndex, levelIndex As Integer
        Dim anchorCell As Object
        ' Layout: the title is on startingRow, the subtitle one row below, the header row two rows
        ' below, and the attribute rows start three rows below.
        anchorCell = sheet.Range("B" & startingRow.ToString)
        anchorCell.Value = "Conjoint Study Design"
        With anchorCell.Font
            .Size = 14
            .Italic = True
            .Bold = True
            .ColorIndex = 41
        End With

        anchorCell.Offset(1, 0).Value = "Attributes and attribute levels of the Conjoint study."
        anchorCell.Offset(1, 0).Font.ColorIndex = 48
        anchorCell.Offset(1, 0).Font.Bold = True
        anchorCell.Offset(2, 0).Value = "Attributes / Levels"
        anchorCell.Offset(2, 0).Font.Bold = True

        'this will be to the right of the attributes list, used to find the rectangle for the attribute levels
        anchorCell = sheet.Range("C" & (startingRow + 3).ToString)

        'find the largest number of levels for this attribute to determine how wide the attribute level table will be
        Dim attrLevels As Integer = 0
        For attrIndex = 0 To study.getNumAttributes - 1
            If attrLevels < study.getNumLevels(attrIndex) Then
                attrLevels = study.getNumLevels(attrIndex)
            End If
        Next
        ' The caller's maxLevels is only a minimum width. With level counts 3, 5 and 2 and
        ' maxLevels 4, the table gets 5 level columns, so no attribute's levels are cut off.
        If attrLevels > maxLevels Then
            maxLevels = attrLevels 'take the greater of number of levels and maxlevels supplied
        End If

        'print out attribute levels range and colorize
        workRange = sheet.Range(anchorCell.Offset(-1, 0), anchorCell.Offset(-1, maxLevels - 1)) ' this should give us only the range for the level headers
        ' Offset(-1) is the header row, the same row as the "Attributes / Levels" label. The
        ' header shading covers exactly maxLevels cells.
        workRange.Interior.ColorIndex = 15
        workRange.Interior.Pattern = Excel.XlPattern.xlPatternSolid
        workRange.BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
        With workRange.Borders(Excel.XlBordersIndex.xlInsideVertical)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .Weight = Excel.XlBorderWeight.xlThin
            .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
        End With

        ' This starts on the header row, so the "Attributes / Levels" label gets the same shading
        ' as the attribute names.
        workRange = sheet.Range(anchorCell.Offset(-1, -1), anchorCell.Offset(study.getNumAttributes - 1, -1))
        'color in the column of attribute names
        workRange.Interior.ColorIndex = 15
        workRange.Interior.Pattern = Excel.XlPattern.xlPatternSolid
        workRange.BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
        With workRange.Borders(Excel.XlBordersIndex.xlInsideHorizontal)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .Weight = Excel.XlBorderWeight.xlThin
            .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
        End With

        ' Only the attribute rows are made taller. The header row keeps its height.
        workRange = sheet.Range(anchorCell.Offset(0, -1), anchorCell.Offset(study.getNumAttributes - 1, -1))
        workRange.RowHeight = 30
        'write the level headers across the top of the level columns
        For attrIndex = 0 To maxLevels - 1
            ' Column 3 is column C, the anchor column, so level column i is worksheet column 3 +
            ' i.
            sheet.Columns(3 + attrIndex).ColumnWidth = 20
            anchorCell.Offset(-1, attrIndex).Value = "Level " & (attrIndex + 1).ToString
            ' Unlocked so headers and names stay editable if the sheet is protected.
            anchorCell.Offset(-1, attrIndex).Locked = False
            anchorCell.Offset(-1, attrIndex).Font.Bold = True
        Next
        For attrIndex = 0 To study.getNumAttributes - 1
            anchorCell.Offset(attrIndex, -1).Value = study.getAttribute(attrIndex)
            anchorCell.Offset(attrIndex, -1).Locked = False
            anchorCell.Offset(attrIndex, -1).WrapText = True
        Next

        'only fill in level values for those attributes/levels which we have
        For attrIndex = 0 To study.getNumAttributes - 1
            For levelIndex = 0 To maxLevels - 1
                ' Cells past an attribute's own level count are written as empty, which clears
                ' anything already in them.
                If (levelIndex >= study.getNumLevels(attrIndex)) Then
                    anchorCell.Offset(attrIndex, levelIndex).Value = ""
                Else
                    anchorCell.Offset(attrIndex, levelIndex).Value = study.getLevels(attrIndex, levelIndex)
                End If
                anchorCell.Offset(attrIndex, levelIndex).WrapText = True
            Next
        Next

        'bound the whole matrix
        workRange = sheet.Range(anchorCell, anchorCell.Offset(study.getNumAttributes - 1, maxLevels - 1))
        workRange.BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
        With workRange.Borders(Excel.XlBordersIndex.xlInsideVertical)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .Weight = Excel.XlBorderWeight.xlThin
            .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
        End With
        With workRange.Borders(Excel.XlBordersIndex.xlInsideHorizontal)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .Weight = Excel.XlBorderWeight.xlThin
            .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
        End With

        workRange = sheet.Range(anchorCell.Offset(0, -1), anchorCell.Offset(study.getNumAttributes - 1, maxLevels - 1))
        'set up the border for the outer area of the part worths
        workRange.BorderAround(Excel.XlLineStyle.xlDash, Excel.XlBorderWeight.xlMedium)

        ' Covers the names column and the level cells, but not the header row.
        workRange.NumberFormat = "@"
        workRange.VerticalAlignment = Excel.Constants.xlCenter
        ' Starts at 2 so the attribute-name column keeps its alignment and only the level columns
        ' are centred.
        For attrIndex = 2 To workRange.Columns.Count
            workRange.Columns(attrIndex).HorizontalAlignment = Excel.Constants.xlCenter
        Next

        If (writeToHidden = True) Then
            ' The hidden copy gets the names and levels, without the title or header rows.
            WriteRangeToHiddenSheet(applicationObject.ActiveWorkbook, "study design", workRange)
        End If

        anchorCell = sheet.Range(anchorCell.Offset(study.getNumAttributes + 6, 0), anchorCell.Offset(maxLevels + 6 + 1, 0))
        Return workRange.Offset(0, -1)
    End Function

End Class
