' Writes a table of respondents by attribute levels onto an Excel worksheet below a given design
' range, and returns the range it fills. The layout is anchored on one cell, which is later moved
' to the first data cell. Every later range is an offset of that cell: column -1 holds respondent
' labels and row -1 holds level headers. Attribute blocks are laid out left to right, the
' partworth array is written in one assignment, and an optional weights column follows the last
' level. The formatted table is also passed to WriteRangeToHiddenSheet under the name
' "partworths".
Option Strict Off
Option Explicit On

Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class ConjointUtility

    '''<summary>
    ''' Write part worth table and return the range it occupies.
    ''' </summary>
    Public Shared Function WritePartworths(ByVal applicationObject As Object, _
                                           ByVal ws As Excel.Worksheet, _
                                           ByVal designRange As Excel.Range, _
                                           ByVal dsgn As StudyDesign, _
                                           ByVal numResp As Integer, _
                                           ByVal partWorths As Double(,), _
                                           ByVal addWeights As Boolean, _
                                           ByVal weights As String(), _
                                           ByVal smallCols As Boolean, _
                                           ByVal hasRespondentIds As Boolean, _
                                           ByRef respIds As String()) As Excel.Range

        Dim ri As Integer
        Dim doneWithName As Object
        Dim rPartworths As Object
        Dim i As Integer
        Dim numLevels As Integer
        Dim cFD As Object
        Dim rngHidden As Object
        Dim totLevels As Integer

        Dim rng As Excel.Range

        Dim a As Integer
        Dim k As Integer
        Dim name As String
        Dim attrIndex As Integer

        Dim ptWt As Double
        Dim numFmt As String


        '' -- WRITE TITLE -- ''
        rPartworths = CType(designRange.Offset(designRange.Rows.Count + 2, 0).Cells(1, 2), Excel.Range)

        With rPartworths.Font
            .Size = 14
            .Italic = True
            .Bold = True
            .ColorIndex = 41
        End With
        rPartworths.Value = "Respondents' Preference Partworths"
        rPartworths.Offset(1, 0).Value = "Respondents' preference partworths.  The most preferred profiles sum up to 100, the least preferred to 0."
        rPartworths.Offset(1, 0).Font.ColorIndex = 48
        rPartworths.Offset(1, 0).Font.Bold = True
        ' k is the header row's offset below the title: the extra weights note pushes it from 2 to
        ' 3.
        If addWeights Then
            rPartworths.Offset(2, 0).Value = "Respondents' weights are used in the computation of market shares (base=1.0)."
            rPartworths.Offset(2, 0).Font.ColorIndex = 48
            rPartworths.Offset(2, 0).Font.Bold = True
            k = 3
        Else
            k = 2
        End If
        rPartworths.Offset(k, 0).Value = "Respondents / Attributes and Levels"
        rPartworths.Offset(k, 0).Font.Bold = True
        rPartworths.Offset(k, 0).WrapText = True

        ' From here rPartworths is the first data cell of the first level: row -1 is the header
        ' row and column -1 is the respondent label column.
        rPartworths = rPartworths.Offset(k + 1, 1)

        cFD = ws.Range(rPartworths.Offset(-1, -1), rPartworths.Offset(numResp - 1, -1))
        cFD.Interior.ColorIndex = 15
        cFD.Interior.Pattern = Excel.XlPattern.xlPatternSolid
        cFD.BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)

        ' Any error from setting the inside borders is ignored, so the outer border drawn above
        ' stays either way.
        Try
            With cFD.Borders(Excel.XlBordersIndex.xlInsideHorizontal)
                .LineStyle = Excel.XlLineStyle.xlContinuous
                .Weight = Excel.XlBorderWeight.xlThin
                .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
            End With
        Catch exc As Exception

        End Try
        System.Diagnostics.Trace.WriteLine("CU_WP00200: " & LBound(respIds) & "-" & UBound(respIds) & ", " & numResp)
        ' Ids are placed by their own array index, so with a 0-based array respIds(0) lands on the
        ' first data row; generated labels are numbered from 1 and shifted back by one.
        If hasRespondentIds Then
            For i = LBound(respIds) To UBound(respIds)
                rPartworths.Offset(i, -1).Cells(1, 1).Value = respIds(i)
            Next
        Else
            For i = 1 To numResp
                rPartworths.Offset(i - 1, -1).Cells(1, 1).Value = "Respondent " & i.ToString
            Next
        End If

        ' doneWithName moves right across the table, starting each attribute at its first level
        ' column, while totLevels adds up the width; for example, attributes with 3 and 2 levels
        ' fill columns 0-2 and 3-4 and give totLevels 5.
        totLevels = 0
        doneWithName = rPartworths
        System.Diagnostics.Trace.WriteLine("CU_WP00300: " & CStr(dsgn.getNumAttributes))
        For attrIndex = 0 To dsgn.getNumAttributes - 1
            numLevels = dsgn.getNumLevels(attrIndex)
            totLevels = totLevels + numLevels
            cFD = ws.Range(doneWithName.Offset(-1, 0), doneWithName.Offset(-1, numLevels - 1))
            cFD.Interior.ColorIndex = 15
            cFD.Interior.Pattern = Excel.XlPattern.xlPatternSolid

            cFD.BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)

            Try
                With cFD.Borders(Excel.XlBordersIndex.xlInsideVertical)
                    .LineStyle = Excel.XlLineStyle.xlContinuous
                    .Weight = Excel.XlBorderWeight.xlThin
                    .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
                End With
            Catch exc As Exception

            End Try

            System.Diagnostics.Trace.WriteLine("CU_WP00350: " & CStr(numLevels))
            For i = 0 To numLevels - 1
                name = dsgn.getLevels(attrIndex, i)
                doneWithName.Offset(-1, i).Value = name
                ' Widths are applied to whole sheet columns under each level, so they also affect
                ' any other content in those columns.
                If smallCols Then
                    CType(doneWithName.Columns(i + 1), Excel.Range).ColumnWidth = 14
                Else
                    CType(doneWithName.Columns(i + 1), Excel.Range).ColumnWidth = 20
                End If
                doneWithName.Offset(-1, i).WrapText = True
                doneWithName.Offset(-1, i).NumberFormat = "@"
                doneWithName.Offset(-1, i).VerticalAlignment = Excel.Constants.xlCenter
            Next

            cFD = ws.Range(doneWithName, doneWithName.Offset(numResp - 1, numLevels - 1))
            cFD.NumberFormat = "@"
            cFD.VerticalAlignment = Excel.Constants.xlCenter
            cFD.HorizontalAlignment = Excel.Constants.xlCenter

            ' Attributes at indexes 1, 3 and so on get a coloured fill, so neighbouring attribute
            ' blocks can be told apart.
            If attrIndex Mod 2 = 1 Then
                cFD.Interior.ColorIndex = 36
            End If
            cFD.BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)

            Try
                With cFD.Borders(Excel.XlBordersIndex.xlInsideHorizontal)
                    .LineStyle = Excel.XlLineStyle.xlContinuous
                    .Weight = Excel.XlBorderWeight.xlThin
                    .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
                End With
            Catch exc2 As Exception

            End Try

            Try
                With cFD.Borders(Excel.XlBordersIndex.xlInsideVertical)
                    .LineStyle = Excel.XlLineStyle.xlContinuous
                    .Weight = Excel.XlBorderWeight.xlThin
                    .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
                End With
            Catch exc As Exception

            End Try

            ' The next attribute starts right after this one's last level column.
            doneWithName = doneWithName.Offset(0, numLevels)
        Next
        ' The label column is included in the hidden-sheet copy only when real respondent ids were
        ' supplied.
        If hasRespondentIds Then
            cFD = ws.Range(rPartworths.Offset(-1, -1), rPartworths.Offset(numResp - 1, totLevels - 1))
        Else
            cFD = ws.Range(rPartworths.Offset(-1, 0), rPartworths.Offset(numResp - 1, totLevels - 1))
        End If
        cFD.BorderAround(Excel.XlLineStyle.xlDash, Excel.XlBorderWeight.xlMedium)
        WriteRangeToHiddenSheet(applicationObject.ActiveWorkbook, "partworths", cFD)

        cFD = ws.Range(rPartworths.Offset(-1, 0), rPartworths.Offset(numResp - 1, totLevels - 1))
        System.Diagnostics.Trace.WriteLine("CU_WP00500: " & CStr(UBound(partWorths, 1)) & ", " & CStr(UBound(partWorths, 2)))
        ' Cells(0,0) is the cell one row up and one column left of a range's first cell, so both
        ' corners reduce to offsets from cFD's header cell: (1,0) for the first data cell and
        ' (1+UBound1, UBound2) for the last; this gives a block exactly the size of the 0-based
        ' partWorths array.
        rng = ws.Range(cFD.Offset(2, 1).Cells(0, 0), cFD.Offset(2 + UBound(partWorths, 1), 1 + UBound(partWorths, 2)).Cells(0, 0))
        rng.Value = partWorths
        For ri = 0 To UBound(partWorths, 1)
            ptWt = 0
            For a = 0 To UBound(partWorths, 2)
                ptWt = ptWt + partWorths(ri, a)
                ' Whole numbers get text format and fractional values show one decimal, e.g. 25
                ' keeps the "@" format while 12.34 shows as 12.3; the row index adds 2 because
                ' Cells(1, ...) is the header row.
                If Int(partWorths(ri, a)) = partWorths(ri, a) Then
                    numFmt = "@"
                Else
                    numFmt = "###0.0"
                End If
                cFD.Cells(ri + 1 + 1, a + 1).NumberFormat = numFmt
            Next
            '' -- If this respondent has no partworths, mark it as missing (color them red). -- ''
            If ptWt = 0 Then
                ' Uses the same Cells(0,0) corner arithmetic, limited to row ri; a row whose
                ' positive and negative values cancel to 0 is also coloured.
                rng = ws.Range(cFD.offset(2 + ri, 1).Cells(0, 0), cFD.Offset(2 + ri, 1 + UBound(partWorths, 2)).Cells(0, 0))
                rng.Interior.ColorIndex = 3
                rng.Interior.Pattern = Excel.XlPattern.xlPatternSolid
            End If
        Next

        ' Without weights the result is the level headers plus data, without the label column.
        If Not addWeights Then
            Return cFD
        End If
        ' The weights column sits just right of the last level column and runs from the header row
        ' to the last respondent row.
        cFD = ws.Range(rPartworths.Offset(-1, totLevels), rPartworths.Offset(numResp - 1, totLevels))
        cFD.ColumnWidth = 20
        cFD.WrapText = True
        cFD.VerticalAlignment = Excel.Constants.xlCenter
        cFD.HorizontalAlignment = Excel.Constants.xlCenter
        cFD.Cells(1, 1).Value = "Respondents' Weights"
        cFD.Cells(1, 1).Interior.ColorIndex = 15
        cFD.Cells(1, 1).Interior.Pattern = Excel.XlPattern.xlPatternSolid
        cFD.Cells(1, 1).BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
        cFD.BorderAround(Excel.XlLineStyle.xlDash, Excel.XlBorderWeight.xlMedium)

        ' Element ri of weights goes to data row ri, one row below the header.
        For ri = 0 To UBound(weights)
            cFD.Cells(ri + 1 + 1, 1).NumberFormat = "###0.0"
            cFD.Cells(ri + 1 + 1, 1).Value2 = weights(ri)
        Next

        ' This repeats the earlier hidden-sheet range widened by the weights column, again with
        ' labels only when ids were supplied; it is passed to WriteRangeToHiddenSheet a second
        ' time under the same name.
        If hasRespondentIds Then
            rngHidden = ws.Range(rPartworths.Offset(-1, -1), cFD)
        Else
            rngHidden = ws.Range(rPartworths.Offset(-1, 0), cFD)
        End If

        ' The returned range runs from the first level header through the bottom of the weights
        ' column.
        cFD = ws.Range(rPartworths.Offset(-1, 0), cFD)

        WriteRangeToHiddenSheet(applicationObject.ActiveWorkbook, "partworths", rngHidden)
        Return cFD
    End Function
End Class
