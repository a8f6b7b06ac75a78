' Loads an Excel range into the inherited OutData matrix, with row and column titles split off.
' ImputeMissingValues first checks the inherited mvmodel against the range held by auxDataMV to
' decide whether an extra segmentation column is present, and it may switch mvmodel to the
' segmented model. Next it turns the label-availability option into title offsets. It then sizes
' the title arrays and, through InstOverride, the OutData matrix, and copies each cell's raw
' Value2 into it. The rngData set here is the same field that a second instance's auxDataMV reads
' in its own check.
Imports Excel = Microsoft.Office.Interop.Excel

Public Class MissingValuesOverride
    Inherits MissingValues

    ''' <summary>
    ''' Returns True whenever it finishes. The only early exit is the exception raised when a
    ''' segmented preference range has no extra column.
    ''' </summary>
    Public Overrides Function ImputeMissingValues(ByVal CurrWB As Object, ByVal FullRange As Object, Optional ByVal lblAvail As enLabelsAvailability = enLabelsAvailability.LabelsAvailable, Optional ByVal Model As enModel = enModel.None, Optional ByRef auxDataMV As MissingValues = Nothing) As Boolean

        Dim ColumnLabelsAvailable As Boolean
        Dim RowLabelsAvailable As Boolean
        Dim i As Integer
        Dim j As Integer 'as ind variable(s)
        Dim InputColsOffset As Integer 'to skip user columns
        Dim ColIdxInTable As Integer
        Dim RowIdxInTable As Integer
        Dim RowOffsetTitles As Integer
        Dim ColOffsetTitles As Integer
        Dim rng As Excel.Range
        ' rngData is stored before any check, so the column-count comparisons below use this
        ' call's range.
        rngData = CType(FullRange, Excel.Range)
        RowOffsetTitles = 0
        ColOffsetTitles = 0
        ColIdxInTable = 1
        RowIdxInTable = 1
        ' A preference range with exactly one more column than the companion perceptual range is
        ' taken to carry segmentation, and mvmodel is upgraded for later use.
        If mvmodel = DataScreening.enModel.PositioningPreference Then
            'either a) no column labels, no segm
            '       b) column labels available, no segm
            '       c) no column labels, segm available
            '       d) no column labels, no segm
            If (Not auxDataMV Is Nothing) AndAlso _
                auxDataMV.mvmodel = DataScreening.enModel.PositioningPerceptual Then
                ' Example: a perceptual range of 6 columns and a preference range of 7 columns
                ' selects the segmented model with an offset of 1.
                If rngData.Columns.Count = auxDataMV.rngData.Columns.Count Then
                    'There is no segm
                    InputColsOffset = 0
                ElseIf rngData.Columns.Count = auxDataMV.rngData.Columns.Count + 1 Then
                    mvmodel = DataScreening.enModel.PositioningPreferenceSeg
                    InputColsOffset = 1
                Else
                    InputColsOffset = 0
                    'There is no segm
                End If
            Else
                InputColsOffset = 0 ' Default value is zero.
            End If
        ElseIf mvmodel = DataScreening.enModel.PositioningPreferenceSeg Then
            If (Not auxDataMV Is Nothing) AndAlso _
            auxDataMV.mvmodel = DataScreening.enModel.PositioningPerceptual Then
                If (rngData.Columns.Count = auxDataMV.rngData.Columns.Count) Then
                    ' An already segmented model whose column count equals the perceptual one
                    ' lacks its extra column, so it is rejected.
                    Throw New Exception("Either there are no column labels, or no segmentation data")
                ElseIf rngData.Columns.Count = auxDataMV.rngData.Columns.Count + 1 Then
                    'seg available
                End If
            Else
                InputColsOffset = 1
            End If
        End If
        ' Each offset is 1 when that side holds titles and 0 otherwise. The *IdxInTable values
        ' give the row or column that the titles are read from.
        Select Case lblAvail
            Case enLabelsAvailability.LabelsAvailable
                ColOffsetTitles = 1
                RowOffsetTitles = 1
                'Labels available - adjust counters for offset
                ColumnLabelsAvailable = True
                RowLabelsAvailable = True
                ColIdxInTable = 1
                RowIdxInTable = 1
            Case enLabelsAvailability.BothLabelsNotAvailable
                ColOffsetTitles = 0
                RowOffsetTitles = 0
                '  Both labels are not available
                ColumnLabelsAvailable = False
                RowLabelsAvailable = False
                ColIdxInTable = 0
                RowIdxInTable = 0
            Case enLabelsAvailability.RowsLabelsNotAvailable
                Dim tmpAddress As String
                ' The top-left cell's address, with the $ signs removed, decides the mode. For
                ' example, "A1" and "B1" give no row titles, while "A5" and "C3" give them.
                tmpAddress = CType(FullRange.Cells.Item(1, 1), Excel.Range).Address(1, 1)
                tmpAddress = tmpAddress.Replace("$", "")
                ColumnLabelsAvailable = False
                ColIdxInTable = 0
                ColOffsetTitles = 0
                If tmpAddress = "A1" Then
                    RowLabelsAvailable = False
                    RowIdxInTable = 0
                    RowOffsetTitles = 0
                ElseIf tmpAddress.StartsWith("A") And Not tmpAddress.EndsWith("1") Then
                    RowLabelsAvailable = True
                    RowIdxInTable = 1
                    RowOffsetTitles = 1
                ElseIf tmpAddress.EndsWith("1") And Not tmpAddress.StartsWith("A") Then
                    RowLabelsAvailable = False
                    RowIdxInTable = 0
                    RowOffsetTitles = 0
                Else
                    RowLabelsAvailable = True
                    RowIdxInTable = 1
                    RowOffsetTitles = 1
                End If
            Case enLabelsAvailability.ColumnsLabelsNotAvailable
                Dim tmpAddress As String
                tmpAddress = CType(FullRange.Cells.Item(1, 1), Excel.Range).Address(1, 1)
                tmpAddress = tmpAddress.Replace("$", "")
                RowLabelsAvailable = False
                RowIdxInTable = 0
                RowOffsetTitles = 0
                ' Same address test as above, but here a start outside column A gives column
                ' titles. For example, "B1" or "C3" enables them, while "A1" or "A5" does not.
                If tmpAddress = "A1" Then
                    ColumnLabelsAvailable = False
                    ColIdxInTable = 0
                    ColOffsetTitles = 0
                ElseIf tmpAddress.StartsWith("A") And Not tmpAddress.EndsWith("1") Then
                    ColumnLabelsAvailable = False
                    ColIdxInTable = 0
                    ColOffsetTitles = 0
                ElseIf tmpAddress.EndsWith("1") And Not tmpAddress.StartsWith("A") Then
                    ColumnLabelsAvailable = True
                    ColIdxInTable = 1
                    ColOffsetTitles = 1
                Else
                    ColumnLabelsAvailable = True
                    ColIdxInTable = 1
                    ColOffsetTitles = 1
                End If
        End Select
        ' Both title arrays are one-based; slot 0 is left empty. For example, a 5x4 range with
        ' both labels gives RowTitles(0..4) and ColumnTitles(0..3).
        ReDim ColumnTitles(FullRange.Columns.Count - ColOffsetTitles)
        ReDim RowTitles(FullRange.Rows.Count - RowOffsetTitles)
        ' Must run before the copy loop, because OutData is reallocated here to exactly the data
        ' rows and columns.
        InstOverride(FullRange.Rows.Count - RowOffsetTitles, FullRange.Columns.Count - ColOffsetTitles)
        ColumnTitles(0) = "" 'i.e. row label at 0,0 does not matter
        For j = 0 To FullRange.Rows.Count - (RowOffsetTitles + 1)
            ' ColumnLabelsAvailable governs the row titles, which are read from column
            ' ColIdxInTable. RowLabelsAvailable governs the column titles below, which are read
            ' from row RowIdxInTable.
            If ColumnLabelsAvailable Then
                RowTitles(j + 1) = CStr(FullRange.Cells(j + 1 + RowOffsetTitles, ColIdxInTable).Text)
            Else
                RowTitles(j + 1) = ""
                'note complicater: suppose we take the range selected be row labels
            End If

            For i = 0 To FullRange.Columns.Count - (1 + ColOffsetTitles)
                ' Column titles are filled only once, on the first data row.
                If RowLabelsAvailable And j = 0 Then ColumnTitles(i + 1) = CStr(FullRange.Cells(RowIdxInTable, i + 1 + ColOffsetTitles).Text)
                ' Cell indices are one-based and shifted past the title row or column. In the 5x4
                ' labelled example, OutData(0,0) comes from cell (2,2).
                rng = FullRange.Cells(j + 1 + RowOffsetTitles, i + 1 + ColOffsetTitles)
                Me.OutData(j, i) = rng.Value2
            Next i
        Next j
        Return True
    End Function
    ''' <summary>
    ''' Zero-based bounds of RowCount-1 by ColumnCount-1, so each data cell has exactly one slot.
    ''' </summary>
    Private Overloads Sub InstOverride(ByVal RowCount As Integer, ByVal ColumnCount As Integer)
        ReDim OutData(RowCount - 1, ColumnCount - 1)
    End Sub
End Class
