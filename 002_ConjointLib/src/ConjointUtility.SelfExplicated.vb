' Builds a self-explicated preference table on the worksheet, below the design range, and
' optionally fills it with existing scores. It writes a title and instructions, a column of
' respondent labels and one column group per attribute holding that attribute's levels. A final
' group holds one column per attribute for importance points, and each respondent row gets a
' formula that reports how far the points are from 100. When writeToHidden is set, the method
' value and the finished table range are recorded on the hidden sheet instead of writing the
' scores.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class ConjointUtility

    Public Shared Sub WriteSelfExplicated(ByVal applicationObject As Object, ByVal ws As Microsoft.Office.Interop.Excel.Worksheet, ByVal designRange As Microsoft.Office.Interop.Excel.Range, ByVal dsgn As StudyDesign, ByVal numResp As Integer, ByVal selfExplicated(,) As Double, ByVal writeToHidden As Boolean, ByVal hasRespondentIds As Boolean, ByRef respIds() As String)
        Const formulaPart1 As String = "=IF(SUM("
        Const formulaPart2 As String = ")<100,CONCATENATE(100-SUM("
        Const formulaPart3 As String = "),"" points left""),IF(SUM("
        Const formulaPart4 As String = ")>100,CONCATENATE(""Remove "",SUM("
        Const formulaPart5 As String = ")-100,"" points""),""""))"

        Dim rCurrentHorz As Object
        ' When writing to the hidden sheet, a "method" entry of 0 is recorded there before any
        ' layout is drawn.
        If writeToHidden Then WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "method", 0)

        Dim r1 As Object
        ' Offsetting by Rows.Count + 2 from the top of designRange leaves two blank rows under it.
        ' Cells(1, 2) shifts one column right so the respondent labels can sit in the design
        ' range's first column.
        r1 = designRange.Offset(designRange.Rows.Count + 2, 0).Cells(1, 2)
        With r1.Font()
            .Size = 14
            .Italic = True
            .Bold = True
            .ColorIndex = 41
        End With
        r1.Value = "Respondents' Self-Reported Preferences"
        r1.Offset(1, 0).Value = "To indicate preferences within each attribute, indicate the most preferred level by a ""1"", the second most preferred by a ""2"", etc."
        r1.Offset(1, 0).Font.ColorIndex = 48
        r1.Offset(1, 0).Font.Bold = True
        r1.Offset(2, 0).Value = "Then, distribute 100 points between the attributes in the ""Attribute Importance"" columns."
        r1.Offset(2, 0).Font.ColorIndex = 48
        r1.Offset(2, 0).Font.Bold = True
        r1.Offset(4, 0).Value = "Respondents / Attributes and Levels"
        r1.Offset(4, 0).Font.Bold = True
        r1.Offset(4, 0).WrapText = True
        ' Moves r1 to the first respondent's first level cell. The level header row is then
        ' r1.Offset(-1, …), the group titles are at Offset(-2, …), and labels are at column offset
        ' -1.
        r1 = r1.Offset(5, 1)
        rCurrentHorz = ws.Range(r1.Offset(-1, -1), r1.Offset(numResp - 1, -1))
        rCurrentHorz.Interior.ColorIndex = 15
        rCurrentHorz.Interior.Pattern = Excel.XlPattern.xlPatternSolid
        rCurrentHorz.BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
        ' Inside borders are set in a Try with the error discarded, so a failed border call does
        ' not stop the rest of the layout.
        Try
            With rCurrentHorz.Borders(Excel.XlBordersIndex.xlInsideHorizontal)
                .LineStyle = Excel.XlLineStyle.xlContinuous
                .Weight = Excel.XlBorderWeight.xlThin
                .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
            End With
        Catch ex As Exception
        End Try
        If hasRespondentIds Then
            ' Each id goes to r1.Offset(intRow, -1), so a zero-based respIds array puts element 0
            ' on the first respondent row.
            For intRow As Integer = LBound(respIds, 1) To UBound(respIds, 1)
                r1.Offset(intRow, -1).Value = respIds(intRow)
            Next
        Else
            For intRow As Integer = 1 To numResp
                r1.Offset(intRow - 1, -1).Value = "Respondent " & intRow.ToString
            Next
        End If
        Dim intRCount As Integer = 0
        Dim r As Object
        r = r1
        ' The loop runs one step past the last attribute. That extra step builds the importance
        ' group, whose "levels" are the attribute names. intRCount sums every group's width and is
        ' used for the outer border.
        For intAttr As Integer = 0 To dsgn.getNumAttributes()
            Dim intNumLev As Integer
            If intAttr < dsgn.getNumAttributes() Then
                intNumLev = dsgn.getNumLevels(intAttr)
            Else
                intNumLev = dsgn.getNumAttributes() ' arbitrarily for importance column
            End If
            intRCount = intRCount + intNumLev

            rCurrentHorz = ws.Range(r.Offset(-1, 0), r.Offset(-1, intNumLev - 1))
            rCurrentHorz.Interior.ColorIndex = 15
            rCurrentHorz.Interior.Pattern = Excel.XlPattern.xlPatternSolid
            rCurrentHorz.BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
            Try
                With rCurrentHorz.Borders(Excel.XlBordersIndex.xlInsideVertical)
                    .LineStyle = Excel.XlLineStyle.xlContinuous
                    .Weight = Excel.XlBorderWeight.xlThin
                    .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
                End With
            Catch ex As Exception
            End Try
            For intLev As Integer = 0 To intNumLev - 1
                Dim currentLev As String
                If intAttr < dsgn.getNumAttributes() Then
                    currentLev = dsgn.getLevels(intAttr, intLev)
                Else
                    currentLev = dsgn.getAttribute(intLev) ' actually, the attribute has no arrayed levels
                End If
                r.Offset(-1, intLev).Value = currentLev
                ' Each level column is set to width 14 so the wrapped header text stays readable.
                r.Columns(intLev + 1).ColumnWidth = 14
                r.Offset(-1, intLev).WrapText = True
                r.Offset(-1, intLev).NumberFormat = "@"
                r.Offset(-1, intLev).VerticalAlignment = Excel.Constants.xlCenter
            Next intLev

            rCurrentHorz = ws.Range(r.Offset(-2, 0), r.Offset(-2, intNumLev - 1))
            rCurrentHorz.Interior.ColorIndex = 15
            rCurrentHorz.Interior.Pattern = Excel.XlPattern.xlPatternSolid
            rCurrentHorz.BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
            Try
                With rCurrentHorz.Borders(Excel.XlBordersIndex.xlEdgeRight)
                    .LineStyle = Excel.XlLineStyle.xlContinuous
                    .Weight = Excel.XlBorderWeight.xlThin
                    .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
                End With
            Catch ex As Exception
            End Try

            If intAttr < dsgn.getNumAttributes() Then
                r.Offset(-2, 0).Value = "Preferences for " & dsgn.getAttribute(intAttr)
            Else
                r.Offset(-2, 0).Value = "Attribute Importance"
            End If

            ' Data block for this group is numResp rows by intNumLev columns. Odd-indexed groups
            ' are shaded so adjacent groups can be told apart.
            rCurrentHorz = ws.Range(r, r.Offset(numResp - 1, intNumLev - 1))
            If intAttr Mod 2 = 1 Then rCurrentHorz.Interior.ColorIndex = 36

            ' Only the importance group gets a checking formula, written in the column just right
            ' of the block on each respondent row.
            If intAttr = dsgn.getNumAttributes() Then  ' write formulas for summing importances to 100
                For k As Integer = 1 To rCurrentHorz.Rows.Count
                    Dim horzCellInRange As Excel.Range = rCurrentHorz.Rows(k)
                    ' The formula needs an A1 reference to this respondent's importance cells.
                    ' Column numbers are converted with ColNumToChar and joined to the row number.
                    Dim beginCellRef As String = ColNumToChar(horzCellInRange.Column) & horzCellInRange.Row.ToString
                    Dim endCellRef As String = ColNumToChar(horzCellInRange.Column + horzCellInRange.Columns.Count - 1) & (horzCellInRange.Row + horzCellInRange.Rows.Count - 1).ToString
                    Dim rangeRef As String = beginCellRef & ":" & endCellRef
                    horzCellInRange.Cells(1, dsgn.getNumAttributes() + 1).Font.ColorIndex = 3
                    ' The formula shows a message based on the row sum: 80 gives "20 points left",
                    ' 115 gives "Remove 15 points", and exactly 100 shows an empty string.
                    horzCellInRange.Cells(1, dsgn.getNumAttributes() + 1).Value2 = formulaPart1 & rangeRef & formulaPart2 & rangeRef & formulaPart3 & rangeRef & formulaPart4 & rangeRef & formulaPart5
                Next
            End If

            rCurrentHorz.BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
            Try
                With rCurrentHorz.Borders(Excel.XlBordersIndex.xlInsideHorizontal)
                    .LineStyle = Excel.XlLineStyle.xlContinuous
                    .Weight = Excel.XlBorderWeight.xlThin
                    .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
                End With
            Catch ex As Exception
            End Try
            Try
                With rCurrentHorz.Borders(Excel.XlBordersIndex.xlInsideVertical)
                    .LineStyle = Excel.XlLineStyle.xlContinuous
                    .Weight = Excel.XlBorderWeight.xlThin
                    .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
                End With
            Catch ex As Exception
            End Try
            ' Steps r right past this group so the next group starts in the adjacent column.
            r = r.Offset(0, intNumLev)
        Next intAttr
        ' With respondent ids, the dashed outer border and the hidden-sheet copy include the label
        ' column. Otherwise they start at the first level column.
        If hasRespondentIds Then
            rCurrentHorz = ws.Range(r1.Offset(-1, -1), r1.Offset(numResp - 1, intRCount - 1))
        Else
            rCurrentHorz = ws.Range(r1.Offset(-1, 0), r1.Offset(numResp - 1, intRCount - 1))
        End If
        rCurrentHorz.BorderAround(Excel.XlLineStyle.xlDash, Excel.XlBorderWeight.xlMedium)
        If writeToHidden Then WriteRangeToHiddenSheet(applicationObject.ActiveWorkbook, "self explicated", rCurrentHorz)
        ' Re-bases the range at the level header row, without the label column, so that Cells(1,
        ' …) is the header row.
        rCurrentHorz = ws.Range(r1.Offset(-1, 0), r1.Offset(numResp - 1, intRCount - 1))
        If Not writeToHidden Then
            For i As Integer = 0 To UBound(selfExplicated, 1)
                For j As Integer = 0 To UBound(selfExplicated, 2)
                    ' Cells is one-based and row 1 is the header, hence i + 1 + 1. For example,
                    ' selfExplicated(0, 0) lands on the first respondent's first level of the
                    ' first attribute. Columns run across all level groups and then the importance
                    ' columns.
                    rCurrentHorz.Cells(i + 1 + 1, j + 1).Value2 = selfExplicated(i, j)
                Next j
            Next i
        End If

    End Sub

End Class
