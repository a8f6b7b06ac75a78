' Writes a revenue-potentials input grid onto a worksheet below an existing design range and
' records it in a hidden sheet. It puts a title and notes first, then sizes the grid to the
' attribute with the most levels. It labels the level columns and attribute rows, writes zero for
' each base level and a prompt for each other level, and shades cells past an attribute's level
' count. Every later range is computed from firstRevenueCell after it has been moved to the first
' data cell, so that move must come before the formatting passes. The finished block, headers
' included, is passed to WriteRangeToHiddenSheet, and a range one column to its left is returned
' to the caller.
Option Explicit On
Imports Microsoft.Office.Interop

Partial Public Class ConjointUtility


    Public Shared Function WriteRevenuePotentials(ByVal applicationObject As Object, _
                                                  ByVal sheet As Excel.Worksheet, _
                                                  ByVal study As StudyDesign, _
                                                  ByVal designRange As Excel.Range) _
                                                  As Excel.Range


        ' These checks run before any cell is written, so a null argument leaves the sheet
        ' unchanged; applicationObject is not checked here.
        If designRange Is Nothing Then Throw New ArgumentNullException("designRange")
        If sheet Is Nothing Then Throw New ArgumentNullException("sheet")
        If study Is Nothing Then Throw New ArgumentNullException("study")

        '  returned to allow caller to remember the first respondent cell
        Dim startingCell As Excel.Range

        ' The anchor is placed two blank rows below the design range and one column to the right
        ' of its left column. For example, designRange A1:D10 gives an offset to A13, and
        ' Cells(1,2) then selects B13.
        Dim firstRevenueCell As Excel.Range = designRange.Offset(designRange.Rows.Count + 2, 0).Cells(1, 2)

        Dim i As Integer
        Dim j As Integer
        Dim numLevels As Integer = 0


        Trace.WriteLine("    Writing Revenue Potential.")
        Trace.WriteLine("         base rev = " & study.m_BaseRevenue)
        Trace.Flush()


        With firstRevenueCell
            .Value = "Revenue Potentials"
            With .Font
                .Size = 14
                .Italic = True
                .Bold = True
                .ColorIndex = 41
            End With
        End With

        With firstRevenueCell.Offset(1, 0)
            .Value = "Incremental revenue potentials (possibly negative) for each attribute level, compared to the base product."
            .Font.ColorIndex = 48
            .Font.Bold = True
        End With
        With firstRevenueCell.Offset(2, 0)
            ' CStr captures the base revenue only when the sheet is written, so the note does not
            ' change if the study value changes later.
            .Value = "The template's base product revenue is set to " & CStr(study.m_BaseRevenue) & "."
            .Font.ColorIndex = 48
            .Font.Bold = True
        End With
        With firstRevenueCell.Offset(3, 0)
            .Value = "The base level of each attribute (the first level by default) is indicated by a zero."
            .Font.ColorIndex = 48
            .Font.Bold = True
        End With

        With firstRevenueCell.Offset(4, 0)
            .Value = "Attributes / Levels"
            .Font.Bold = True
        End With

        '  number of levels rows that must be filled in:  one for each
        '  level of the greatest multilevel attribute
        firstRevenueCell = firstRevenueCell.Offset(5, 1)
        ' numLevels stays 0 when the study has no attributes. In that case the level loops below
        ' do not run.
        numLevels = 0
        For i = 0 To study.getNumAttributes - 1
            If numLevels < study.getNumLevels(i) Then
                numLevels = study.getNumLevels(i)
            End If
        Next

        '  shade  header row cell ranges
        With sheet.Range(firstRevenueCell.Offset(-1, 0), firstRevenueCell.Offset(-1, numLevels - 1))
            ' This range is the header row. It starts at the first level column and spans
            ' numLevels columns.
            .Interior.ColorIndex = 15
            .Interior.Pattern = Excel.XlPattern.xlPatternSolid
            .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
            With .Borders(Excel.XlBordersIndex.xlInsideVertical)
                .LineStyle = Excel.XlLineStyle.xlContinuous
                .Weight = Excel.XlBorderWeight.xlThin
                .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
            End With
        End With

        '  shade corresponding first column cell range
        With sheet.Range(firstRevenueCell.Offset(-1, -1), firstRevenueCell.Offset(study.getNumAttributes() - 1, -1))
            ' This range is the label column. It runs from the "Attributes / Levels" row down to
            ' the last attribute row.
            .Interior.ColorIndex = 15
            .Interior.Pattern = Excel.XlPattern.xlPatternSolid
            .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
            With .Borders(Excel.XlBordersIndex.xlInsideHorizontal)
                .LineStyle = Excel.XlLineStyle.xlContinuous
                .Weight = Excel.XlBorderWeight.xlThin
                .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
            End With
        End With

        With sheet.Range(firstRevenueCell.Offset(0, -1), firstRevenueCell.Offset(study.getNumAttributes() - 1, -1))
            ' Tall rows combine with WrapText so that long attribute names and entry prompts stay
            ' readable.
            .RowHeight = 45
        End With


        For j = 0 To numLevels - 1
            ' Widths are set by absolute sheet column, starting at the third column, not relative
            ' to the anchor.
            sheet.Columns(3 + j).ColumnWidth = 20
            firstRevenueCell.Offset(-1, j).Value = "Level " & (j + 1).ToString
            ' Labels are unlocked so users can still edit them if the sheet is protected.
            firstRevenueCell.Offset(-1, j).Locked = False
            firstRevenueCell.Offset(-1, j).Font.Bold = True

        Next
        For j = 0 To study.getNumAttributes() - 1
            firstRevenueCell.Offset(j, -1).Value = study.getAttribute(j)
            firstRevenueCell.Offset(j, -1).Locked = False
            firstRevenueCell.Offset(j, -1).WrapText = True
        Next

        For i = 0 To study.getNumAttributes() - 1

            For j = 0 To numLevels - 1

                ' An attribute with fewer levels than numLevels gets its extra cells shaded and
                ' blanked. This keeps the grid rectangular without offering invalid entries.
                If j >= study.getNumLevels(i) Then
                    '  fill cell with background pattern
                    firstRevenueCell.Cells(i + 1, j + 1).Interior.ColorIndex = 15
                    firstRevenueCell.Cells(i + 1, j + 1).Interior.Pattern = Excel.XlPattern.xlPatternSolid

                    firstRevenueCell.Offset(i, j).Value = ""
                Else
                    If j = 0 Then
                        ' Level index 0 is treated as the base level, matching the note written
                        ' above.
                        firstRevenueCell.Offset(i, j).Value = "0"
                    Else
                        firstRevenueCell.Offset(i, j).Value = "Enter incremental revenue for " & study.getLevels(i, j) & " here"
                    End If
                End If
                firstRevenueCell.Offset(i, j).WrapText = True

            Next
        Next

        With sheet.Range(firstRevenueCell, firstRevenueCell.Offset(study.getNumAttributes() - 1, numLevels - 1))
            ' This draws a thin outline and inner vertical lines around the data cells only.
            .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
            With .Borders(Excel.XlBordersIndex.xlInsideVertical)
                .LineStyle = Excel.XlLineStyle.xlContinuous
                .Weight = Excel.XlBorderWeight.xlThin
                .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
            End With
        End With
        With sheet.Range(firstRevenueCell.Offset(-1, -1), firstRevenueCell.Offset(study.getNumAttributes() - 1, numLevels - 1))
            ' A dashed medium outline is drawn around the whole block, including the header row
            ' and label column.
            .BorderAround(Excel.XlLineStyle.xlDash, Excel.XlBorderWeight.xlMedium)
            With .Borders(Excel.XlBordersIndex.xlInsideHorizontal)
                .LineStyle = Excel.XlLineStyle.xlContinuous
                .Weight = Excel.XlBorderWeight.xlThin
                .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
            End With

            ' The "@" text format makes values typed later into the block be kept as text.
            .NumberFormat = "@"
            .VerticalAlignment = Excel.Constants.xlCenter
        End With


        Dim savedBlock As Excel.Range = sheet.Range( _
            firstRevenueCell.Offset(-1, -1), _
            firstRevenueCell.Offset(study.getNumAttributes() - 1, numLevels - 1))
        ' The saved block includes the header row and label column, so the hidden copy holds
        ' labels along with the values. The workbook is reached late-bound through
        ' applicationObject.
        WriteRangeToHiddenSheet(applicationObject.ActiveWorkbook(), "revenue potential", savedBlock)

        ' Like the other template writers, the caller gets the saved block one column to the left,
        ' so the next block starts two blank rows below the grid.
        startingCell = savedBlock.Offset(0, -1)
        ' The returned range has the same size as savedBlock, and its left edge lines up with
        ' designRange's first column.
        Return startingCell


    End Function



End Class
