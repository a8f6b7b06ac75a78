' Reads a block of cells from an Excel range into a numeric array, marks which cells are blank or
' non-numeric, and lets the user repair the gaps through a dialog. The repair can delete rows over
' a missing-count threshold, fill gaps with the column mean or median, or run regression
' imputation. ImputeMissingValues is the entry point. FillActualData builds _ActualData,
' _bActData, _MissingRowList and _OrigRowsList. ShowTaskSelection then runs repeatedly while
' _Retry is set. The repaired array ends in OutData, with RowTitles and ColumnTitles kept parallel
' to it, index 0 of each left blank.
Option Strict Off
Option Explicit On

Imports ME4XL.DataScreening
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports PLUSManaged.ME.Modeling
Imports PLUSManaged
Imports PLUSManaged.ME

''' <summary>
''' AutoDual generates a dual COM interface for the class, so COM clients such as Excel macros can
''' reach its public fields and methods.
''' </summary>
<ClassInterface(ClassInterfaceType.AutoDual)> _
Public Class MissingValues

    ''' <summary>
    ''' regressionRSquared and regressionUseImputed are passed unchanged to
    ''' MultipleRegression.Execute when the user picks regression.
    ''' </summary>
    Public regressionRSquared As Double
    ''' <summary>
    ''' Percent of a row's columns that must be missing for listwise deletion to drop it. It seeds
    ''' the dialog, but the value read back from the dialog is the one applied.
    ''' </summary>
    Public deletionThreshold As Integer
    Public regressionUseImputed As Boolean

    Public mvmodel As DataScreening.enModel
    Public rngData As Microsoft.Office.Interop.Excel.Range
    ''' <summary>
    ''' The title of data row r is RowTitles(r + 1), and the title of data column c is
    ''' ColumnTitles(c + 1); the summaries look them up this way.
    ''' </summary>
    Public RowTitles() As String
    Public ColumnTitles() As String
    ''' <summary>
    ''' Result of the repair. ImputeMissingValues falls back to the read data when no repair
    ''' produced an array.
    ''' </summary>
    Public OutData(,) As Double
    Public DeletedRowCount As Integer
    ''' <summary>
    ''' True after a cancel, or when the chosen repair returned no array.
    ''' </summary>
    Public NoOutput As Boolean = True
    ''' <summary>
    ''' Text describing deletions and fills. The repair routines append to it, and it is traced and
    ''' cleared after each dialog pass.
    ''' </summary>
    Public SummaryInfo As String

    ''' <summary>
    ''' A 2-by-n array of missing cells. Row 0 holds the zero-based source data row and row 1 the
    ''' column. Each missing cell appends one column, and the array grows across calls on the same
    ''' instance.
    ''' </summary>
    Public f(,) As Double

    Enum enLabelsAvailability
        RowsLabelsNotAvailable
        ColumnsLabelsNotAvailable
        BothLabelsNotAvailable
        LabelsAvailable
        ' Names the callers use for the same layouts: labels in the first row and column, or in
        ' the first row only. The Bass ranges hold data only; their labels stand in the template's
        ' rows beside the range.
        ColRow = LabelsAvailable
        RowAndColumnLabels = LabelsAvailable
        ColOnly = RowsLabelsNotAvailable
        LabelsInRows = BothLabelsNotAvailable
    End Enum

    ''' <summary>
    ''' Key is the row index in _ActualData at read time; value is the number of missing cells in
    ''' that row. Only rows with at least one missing cell appear.
    ''' </summary>
    Private _MissingRowList As New SortedList
    ''' <summary>
    ''' Values read, with 0.0 where a cell was missing; _bActData holds the matching presence flags
    ''' (False = missing).
    ''' </summary>
    Private _ActualData(,) As Double
    Private _bActData(,) As Boolean
    Private _sbInfo As System.Text.StringBuilder
    ''' <summary>
    ''' Set by ShowTaskSelection to make ImputeMissingValues show the dialog again.
    ''' </summary>
    Private _Retry As Boolean = False
    Private _iHiddenColCount As Integer
    Private _iHiddenRowCount As Integer
    ''' <summary>
    ''' One entry per kept row, in the same order as the _ActualData rows; the value is the row's
    ''' label or "". FillActualData first keys it by 1-based source row, then rekeys it 0..n-1.
    ''' Later removals leave gaps, so a key names the row's position at read time.
    ''' </summary>
    Private _OrigRowsList As New SortedList
    ''' <summary>
    ''' When set, the Catch in ImputeMissingValues rethrows instead of showing a message box.
    ''' FillActualData sets it for the empty-column error, after showing its own message.
    ''' </summary>
    Private _bBubbleException As Boolean
    Private _bUserCancel As Boolean
    ''' <summary>
    ''' Cleared after one listwise deletion, so later dialog passes offer only the filling methods.
    ''' </summary>
    Private _bCanDoDeletion As Boolean

    Enum enModel
        None
        Positioning
        Cluster
        CrossSection
        ClusterSegmentation
        Mean
    End Enum

    ''' <summary>
    ''' Row identifiers removed so far. FillActualData adds 1-based source row numbers of
    ''' Positioning rows without variation; ImputeMissingValues reports and clears those. The
    ''' deletion routines then add _OrigRowsList keys and keep the array sorted.
    ''' </summary>
    Public DeletedRows() As Integer

    ''' <summary>
    ''' Returns False when reading fails (unless the error is bubbled), when every row is
    ''' incomplete, or when the user cancels. Otherwise it returns True with OutData holding the
    ''' result.
    ''' </summary>
    Public Overridable Function ImputeMissingValues(ByVal CurrWB As Object, ByVal Rng As Object, Optional ByVal lblAvail As enLabelsAvailability = enLabelsAvailability.LabelsAvailable, Optional ByVal Model As enModel = enModel.None, Optional ByRef auxDataMV As MissingValues = Nothing) As Boolean
        Dim i As Integer
        Dim rngData As Microsoft.Office.Interop.Excel.Range
        Dim msg As String
        Dim ctr As Integer

        Try
            ' Reset on each call so that a cancel or a deletion from an earlier call does not
            ' carry over.
            _bUserCancel = False ' user selected to quit the missing value imputation
            _bCanDoDeletion = True
            SummaryInfo = ""

            rngData = CType(Rng, Microsoft.Office.Interop.Excel.Range)
            _bBubbleException = False

            FillActualData(rngData, lblAvail, Model)

            ' Under Positioning, rows may have been dropped while reading. For example,
            ' DeletedRows {2, 7} gives "Deleted 2 rows for no preference indication: 2 7 ".
            ' Clearing the array afterwards lets the deletion routines start a fresh list of keys.
            If Not IsNothing(DeletedRows) Then
                i = DeletedRows.GetLength(0)
                If i > 1 Then
                    msg = "Deleted " & CStr(DeletedRows.GetLength(0)) & " rows for no preference indication: "
                Else
                    msg = "Deleted " & CStr(DeletedRows.GetLength(0)) & " row for no preference indication: "
                End If
                For i = 0 To DeletedRows.GetLength(0) - 1
                    msg = msg & CStr(DeletedRows(i)) & " "
                Next

                MsgBox(msg, MsgBoxStyle.Information, "Data Screening")
                DeletedRows = Nothing
            End If

            ' The dialog appears only when some row has a missing or non-numeric cell; otherwise
            ' the read data becomes OutData below.
            If _MissingRowList.Count > 0 Then
                If lblAvail = enLabelsAvailability.RowsLabelsNotAvailable Or _
                        lblAvail = enLabelsAvailability.BothLabelsNotAvailable Then
                    ctr = 0
                Else
                    ctr = 1
                End If

                ' The gap list is compared with the data rows actually read. With one header and
                ' all 10 data rows incomplete, 10 = 10, and imputation stops because no complete
                ' row is left.
                If _MissingRowList.Count = _ActualData.GetLength(0) Then
                    MessageBox.Show("Every row contains a non-numeric or missing value.  Possibly a blank column was selected.  Please ensure that some rows contain complete data.", _
                                    "Data Screening Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If
                ' Each pass lets the user pick a method. Listwise deletion that leaves incomplete
                ' rows, or a singular regression, sets _Retry so the remaining gaps get another
                ' pass.
                Do
                    ShowTaskSelection()
                    Trace.WriteLine(SummaryInfo)
                    SummaryInfo = ""
                Loop While _Retry
            End If
        Catch ex As Exception
            ' Bubbled errors reach the caller; any other error becomes a message box and a False
            ' result.
            If _bBubbleException Then
                Throw ex
            Else
                MessageBox.Show(ex.Message & vbNewLine, "Impute Missing Values Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If
        End Try

        ' Reached when no row was incomplete, so the read data itself is the result.
        If OutData Is Nothing Then
            OutData = _ActualData
        End If

        If _bUserCancel Then
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Compares only upper bounds, never values. None needs both rows and columns to match,
    ''' Positioning only columns, and Cluster only rows; any other model throws MV00100. For
    ''' example, 10x4 against 12x4 is True under Positioning and False under None.
    ''' </summary>
    Public Function CompareArrays(ByVal Data1(,) As Double, ByVal Data2(,) As Double, Optional ByVal model As enModel = enModel.None) As Boolean

        Select Case model
            Case enModel.None
                If Data1.GetUpperBound(0) = Data2.GetUpperBound(0) And Data1.GetUpperBound(1) = Data2.GetUpperBound(1) Then
                    Return True
                Else
                    Return False
                End If
            Case enModel.Positioning
                If Data1.GetUpperBound(1) = Data2.GetUpperBound(1) Then
                    Return True
                Else
                    Return False
                End If
            Case enModel.Cluster
                If Data1.GetUpperBound(0) = Data2.GetUpperBound(0) Then
                    Return True
                Else
                    Return False
                End If
            Case Else
                Throw New Exception("MV00100:  Model undefined")
        End Select

    End Function

    ''' <summary>
    ''' Removes from OutData the rows whose _OrigRowsList keys appear in RowsToBeDeleted, updating
    ''' _OrigRowsList, RowTitles and DeletedRows to match. Keys that are not found are ignored, and
    ''' Nothing returns at once. OutData rows must be parallel to _OrigRowsList.
    ''' </summary>
    Public Sub MatchMissingRows(ByVal RowsToBeDeleted() As Integer)
        Dim deletedNewData(,) As Double
        Dim del As Boolean
        Dim RowCtr As Integer
        Dim ctr2 As Integer
        Dim ctrNew As Integer
        Dim MatchedLists As New SortedList
        Dim Matchctr As Integer
        Dim index() As Integer
        Dim indexctr As Integer
        Dim i As Integer
        Dim j As Integer
        Dim ctrDel As Integer

        del = False
        RowCtr = 0

        If IsNothing(RowsToBeDeleted) Then Exit Sub

        Dim ctr As Integer
        Dim KeyList As IList
        Dim ValueList As IList
        KeyList = _OrigRowsList.GetKeyList
        ValueList = _OrigRowsList.GetValueList

        ' Translates keys into positions. MatchedLists is keyed by position, so a key given twice
        ' raises ArgumentException on the second Add.
        For ctr = 0 To RowsToBeDeleted.GetUpperBound(0)
            If KeyList.Contains(RowsToBeDeleted(ctr)) Then
                MatchedLists.Add(KeyList.IndexOf(RowsToBeDeleted(ctr)), "")
                Matchctr += 1
            End If
        Next

        ' DeletedRows grows by the match count, and ctr2 points at the first new slot.
        If IsNothing(DeletedRows) Then
            ReDim Preserve DeletedRows(Matchctr - 1)
            ctr2 = 0
        Else
            ctr2 = DeletedRows.GetLength(0)
            ReDim Preserve DeletedRows(DeletedRows.GetLength(0) + Matchctr - 1)
        End If

        ReDim index(Matchctr - 1)

        ' The result has Matchctr fewer rows. For example, 6 rows with 2 matched gives an upper
        ' bound of 3, that is 4 rows.
        ReDim deletedNewData(OutData.GetUpperBound(0) - Matchctr, OutData.GetUpperBound(1))

        ' del is True for a kept row, which is copied to the next RowCtr slot. A matched row
        ' records its key and position instead.
        For i = OutData.GetLowerBound(0) To OutData.GetUpperBound(0)
            If MatchedLists.ContainsKey(i) Then
                del = False
                DeletedRows(ctr2) = KeyList(i)
                ctr2 = ctr2 + 1
                index(indexctr) = i
                indexctr = indexctr + 1
            Else
                del = True
            End If
            If del Then
                For j = OutData.GetLowerBound(1) To OutData.GetUpperBound(1)
                    deletedNewData.SetValue(OutData.GetValue(i, j), RowCtr, j)
                Next
                RowCtr = RowCtr + 1
            End If
        Next

        ' Removing from the highest position down keeps the lower positions in index valid.
        For i = index.GetUpperBound(0) To 0 Step -1
            _OrigRowsList.RemoveAt(index(i))
        Next

        ' DeleteThresholdRows relies on this sorted order for its binary search.
        Array.Sort(DeletedRows)

        AddRowTitles()

        Dim ch As New Matrix(deletedNewData)

        MsgBox(ch.ToString)

        OutData = deletedNewData

    End Sub

    ''' <summary>
    ''' Allocates the value and flag arrays with the given counts; they start as 0.0 and False.
    ''' </summary>
    Private Sub Inst(ByVal RowCount As Integer, ByVal ColumnCount As Integer)
        ReDim _ActualData(RowCount - 1, ColumnCount - 1)
        ReDim _bActData(RowCount - 1, ColumnCount - 1)
    End Sub

    ''' <summary>
    ''' Decides offsets from the label layout, stops on an empty column under Positioning, and reads
    ''' each data row. Under Positioning it skips rows without variation. It records every missing
    ''' cell, then trims the arrays to the rows kept.
    ''' </summary>
    Private Sub FillActualData(ByVal FullRange As Microsoft.Office.Interop.Excel.Range, ByVal LabelsAvail As enLabelsAvailability, ByVal Model As enModel)
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim m As Integer
        Dim rng As Microsoft.Office.Interop.Excel.Range
        Dim bRowAvailable As Boolean
        Dim bColAvailable As Boolean
        Dim ctrMissing As Integer = 0
        Dim l As Integer
        Dim ColCtr As Integer
        Dim bFreshRow As Boolean
        Dim bAddRow As Boolean
        Dim TempList As New SortedList
        Dim ColStart As Integer
        Dim RowStart As Integer
        Dim ColOffset As Integer
        Dim RowOffset As Integer
        Dim di As Long
        Dim bCheck As Boolean = True
        Dim firstCell As Microsoft.Office.Interop.Excel.Range
        Dim firstCellAddress As String
        Dim addressRow As Microsoft.Office.Interop.Excel.Range
        Dim addressRowString As String
        Dim addressColumn As Microsoft.Office.Interop.Excel.Range
        Dim addressColumnString As String

        ' bColAvailable means a label column holds row titles, and ColStart is that column.
        ' bRowAvailable means a header row holds column titles, and RowStart is that row. The
        ' offsets move data reads past them.
        Select Case LabelsAvail

            Case enLabelsAvailability.LabelsAvailable
                ColOffset = 1
                RowOffset = 1
                bColAvailable = True
                bRowAvailable = True
                ColStart = 1
                RowStart = 1

            Case enLabelsAvailability.BothLabelsNotAvailable
                ColOffset = 0
                RowOffset = 0
                bColAvailable = False
                bRowAvailable = False
                ColStart = 0
                RowStart = 0

            Case enLabelsAvailability.RowsLabelsNotAvailable

                ' Examples: $D$1 becomes D1 and, being in row 1, gives no header row; A5 and C3
                ' both give a header row.
                firstCell = FullRange.Cells(1, 1)
                firstCellAddress = firstCell.Address(1, 1, Microsoft.Office.Interop.Excel.XlReferenceStyle.xlA1)
                firstCellAddress = firstCellAddress.Replace("$", "")

                bColAvailable = False
                ColStart = 0
                ColOffset = 0

                ' Label presence is inferred from the first cell's address. A header row is assumed
                ' unless the first cell is in row 1.
                If firstCellAddress = "A1" Then
                    bRowAvailable = False
                    RowStart = 0
                    RowOffset = 0

                ElseIf firstCellAddress.StartsWith("A") And Not firstCellAddress.EndsWith("1") Then
                    bRowAvailable = True
                    RowStart = 1
                    RowOffset = 1

                ElseIf firstCell.Row = 1 Then
                    bRowAvailable = False
                    RowStart = 0
                    RowOffset = 0

                Else

                    bRowAvailable = True
                    RowStart = 1
                    RowOffset = 1

                End If

            Case enLabelsAvailability.ColumnsLabelsNotAvailable

                ' There is no header row; a label column is assumed unless the first cell is in
                ' column A. For example, B1 or C4 puts labels in the range's first column, while
                ' A7 gives none.
                addressRow = FullRange.Cells(1, 1)
                addressRowString = addressRow.Address(1, 1, Microsoft.Office.Interop.Excel.XlReferenceStyle.xlA1)
                addressRowString = addressRowString.Replace("$", "")

                bRowAvailable = False
                RowStart = 0
                RowOffset = 0

                If addressRowString = "A1" Then
                    bColAvailable = False
                    ColStart = 0
                    ColOffset = 0

                ElseIf addressRowString.StartsWith("A") And Not addressRowString.EndsWith("1") Then
                    bColAvailable = False
                    ColStart = 0
                    ColOffset = 0

                ElseIf addressRowString.EndsWith("1") And Not addressRowString.StartsWith("A") Then
                    bColAvailable = True
                    ColStart = 1
                    ColOffset = 1

                Else
                    bColAvailable = True
                    ColStart = 1
                    ColOffset = 1
                End If

        End Select

        Dim dummy As Microsoft.Office.Interop.Excel.Range

        ' Scans each column from the range's second row and second column, whatever the label
        ' layout. Under Positioning, a column with no value in any scanned cell stops the whole
        ' run.
        For j = 0 To FullRange.Columns.Count - 2

            ColCtr = 0
            bCheck = True

            For i = 0 To FullRange.Rows.Count - 1

                If FullRange.Cells(i + 2, j + 2).Value Is Nothing Then
                    ColCtr = ColCtr + 1
                Else
                    bCheck = False
                    Exit For
                End If

            Next

            If bCheck And ColCtr = FullRange.Rows.Count And Model = enModel.Positioning Then
                _bBubbleException = True
                MsgBox("Empty column in the dataset. Positioning can not proceed.", MsgBoxStyle.Critical)
                Throw New Exception("Empty column in the dataset. Positioning can not proceed.")
            End If

        Next

        ' One more slot than data columns, leaving index 0 blank.
        ReDim ColumnTitles(FullRange.Columns.Count - ColOffset)

        ' Sized for every data row, then trimmed to the kept count k after the loop.
        Inst(FullRange.Rows.Count - RowOffset, FullRange.Columns.Count - ColOffset)

        ColumnTitles(0) = ""

        k = 0

        For i = 0 To FullRange.Rows.Count - (RowOffset + 1)
            bAddRow = True
            ' dummy is the first numeric cell of the row, and the row is kept only if another
            ' numeric cell differs from it. For example, 3,3,3 is dropped and 3,4,3 is kept. A row
            ' with no numeric cell is also dropped, because dummy ends on a non-numeric cell.
            If Model = enModel.Positioning Then
                j = 0

                dummy = FullRange.Cells(i + 1 + RowOffset, j + 1 + ColOffset)

                Do While j < FullRange.Columns.Count - (1 + ColOffset) And Not IsNumeric(dummy.Value2)
                    j = j + 1
                    dummy = FullRange.Cells(i + 1 + RowOffset, j + 1 + ColOffset)
                Loop

                bAddRow = False

                For m = 0 To FullRange.Columns.Count - (1 + ColOffset)
                    rng = FullRange.Cells(i + 1 + RowOffset, m + 1 + ColOffset)
                    If Not IsNothing(rng.Value2) And Not IsNothing(dummy.Value2) Then
                        If IsNumeric(rng.Value2) And IsNumeric(dummy.Value2) Then
                            If dummy.Value2 <> rng.Value2 Then
                                bAddRow = True
                                Exit For
                            End If
                        End If
                    End If

                Next

            End If

            ' di counts this row's missing cells and l is the target column. k, the kept-row
            ' index, differs from i because dropped rows leave no gap.
            di = 0
            l = 0

            If bAddRow Then

                ' Keyed by the 1-based source data row number.
                If bColAvailable Then
                    _OrigRowsList.Add(i + 1, FullRange.Cells(i + 1 + RowOffset, ColStart).Text)
                Else
                    _OrigRowsList.Add(i + 1, "")
                End If

                For m = 0 To FullRange.Columns.Count - (1 + ColOffset)
                    ' Titles are read only for the first kept row, because bRowAvailable is
                    ' cleared after it.
                    If bRowAvailable Then
                        ColumnTitles(l + 1) = FullRange.Cells(RowStart, m + 1 + ColOffset).Text
                    End If
                    rng = FullRange.Cells(i + 1 + RowOffset, m + 1 + ColOffset)
                    ' Blank cells and non-numeric text both count as missing: the value is 0.0,
                    ' the flag False, and (i, m) is appended to f.
                    If IsNothing(rng.Value2) Or Not IsNumeric(rng.Value2) Then
                        di = di + 1
                        _ActualData(k, l) = 0.0
                        _bActData(k, l) = False
                        l = l + 1

                        If f Is Nothing Then
                            ReDim f(1, 0)
                        Else
                            ReDim Preserve f(1, f.GetLength(1))
                        End If

                        f(0, f.GetUpperBound(1)) = i
                        f(1, f.GetUpperBound(1)) = m

                    Else
                        _ActualData(k, l) = rng.Value2
                        _bActData(k, l) = True
                        l = l + 1
                    End If
                Next

                ' Keyed by the kept index k, so the keys line up with _ActualData rows.
                If di > 0 Then
                    _MissingRowList.Add(k, di)
                End If

                bRowAvailable = False
                k = k + 1
            Else

                ' The dropped row is recorded as a 1-based source data row number for the report
                ' in ImputeMissingValues.
                If IsNothing(DeletedRows) Then
                    ReDim Preserve DeletedRows(0)
                Else
                    ReDim Preserve DeletedRows(DeletedRows.GetLength(0))
                End If

                DeletedRows(DeletedRows.GetUpperBound(0)) = i + 1
            End If
        Next

        AddRowTitles()

        ' Copies the first k rows so _ActualData holds exactly the kept rows. _bActData keeps its
        ' full size, and only its first k rows match the data. If k is 0, the copy is empty.
        Dim TempData(,) As Double
        ReDim TempData(k - 1, _ActualData.GetUpperBound(1))

        For i = 0 To k - 1
            For j = 0 To _ActualData.GetUpperBound(1)
                TempData(i, j) = _ActualData(i, j)
            Next
        Next

        _ActualData = Nothing

        _ActualData = TempData

        ' Rekeys the list 0..n-1 in the same order, so its keys equal positions in _ActualData and
        ' match the _MissingRowList keys.
        For i = 0 To _OrigRowsList.Count - 1
            TempList.Add(i, _OrigRowsList.GetByIndex(i))
        Next
        _OrigRowsList = Nothing
        _OrigRowsList = TempList

    End Sub

    ''' <summary>
    ''' One dialog pass: sets up the form, applies the chosen repair to _ActualData, and sets _Retry
    ''' and NoOutput.
    ''' </summary>
    Private Sub ShowTaskSelection()

        Dim SelTask As New frmDataScreeningSelectTask

        ' The deletion controls are enabled only while _bCanDoDeletion is set; after a deletion,
        ' averaging is preselected instead.
        SelTask.DeletionThreshold = CStr(deletionThreshold)
        SelTask.NumDelThreshold.Enabled = _bCanDoDeletion
        SelTask.rdListwiseDel.Enabled = _bCanDoDeletion
        SelTask.labelFixedRows.Enabled = _bCanDoDeletion
        If _bCanDoDeletion Then
            SelTask.rdListwiseDel.Checked = True
        Else
            SelTask.rdAvg.Checked = True
            SelTask.rdListwiseDel.Checked = False
        End If

        If IsNothing(DeletedRows) Then
            SelTask.Label1.Text = "The data selected is incomplete (" & _MissingRowList.Count & " rows affected).  Please choose an option to automatically fix this, or Cancel to return to the data."
        Else
            SelTask.Label1.Text = "The data selected is incomplete (" & _MissingRowList.Count & " rows affected).  Please choose an option to automatically fix this, or Cancel to return to the data."
        End If

        ' The form receives the live list of incomplete rows and the column count.
        SelTask.MissingRowList = _MissingRowList
        SelTask.NumColumns = _ActualData.GetLength(1)

        If SelTask.ShowDialog = Windows.Forms.DialogResult.OK Then
            Select Case SelTask.SelectedTask
                Case enTask.ListwiseDeletion
                    Dim delrow As Integer
                    Dim delctr As Integer
                    ' Rows below the threshold stay incomplete; they trigger another pass in which
                    ' only the filling methods are enabled.
                    delrow = SelTask.DeletionThreshold
                    OutData = DeleteThresholdRows(_ActualData, _MissingRowList, delrow)
                    _ActualData = OutData
                    _bCanDoDeletion = False
                    If _MissingRowList.Count > 0 Then
                        _Retry = True
                    Else
                        _Retry = False
                    End If
                    If deletionThreshold < 0 Then
                        deletionThreshold = 0
                    End If
                ' Both fills write into _ActualData in place, so OutData and _ActualData refer to
                ' the same array.
                Case enTask.Average
                    OutData = FillAverageValues(_ActualData, _bActData)
                    _Retry = False
                Case enTask.Median
                    OutData = FillMedianValues(_ActualData, _bActData)
                    _Retry = False
                ' On a "Matrix is singular." failure, takes the regression object's partial data,
                ' flags and missing list and sets _Retry so the user can pick another method.
                ' Other errors propagate to ImputeMissingValues.
                Case enTask.Regression
                    Dim MultiReg As MultipleRegression = Nothing
                    Try
                        MultiReg = New MultipleRegression(_ActualData, _bActData, _MissingRowList, RowTitles, ColumnTitles)
                        OutData = MultiReg.Execute(regressionRSquared, regressionUseImputed)
                        _Retry = MultiReg.bRetryWithOtherTask
                    Catch ex As Exception
                        If ex.Message = "Matrix is singular." Then
                            _ActualData = MultiReg.ResultData
                            _bActData = MultiReg.ActDataInBool
                            _MissingRowList = MultiReg.MissingRowList
                            _Retry = True
                        Else
                            Throw ex
                        End If
                    End Try
            End Select

            If OutData Is Nothing Then NoOutput = True Else NoOutput = False

        Else
            ' Cancel ends the loop and makes ImputeMissingValues return False.
            _bUserCancel = True
            NoOutput = True
            _Retry = False
        End If
        SelTask.Dispose()

    End Sub

    ''' <summary>
    ''' Returns a compacted copy without rows whose missing count reaches the threshold. It also
    ''' updates DeletedRows, _MissingRowList, _OrigRowsList, _bActData, RowTitles and SummaryInfo.
    ''' MissingList is _MissingRowList, so its removals in the second loop are visible through the
    ''' same list.
    ''' </summary>
    Private Function DeleteThresholdRows(ByVal ActualData(,) As Double, ByVal MissingList As SortedList, ByVal DelThreshold As Integer) As Double(,)
        Dim ResultData(,) As Double = Nothing
        Dim i As Integer
        Dim j As Integer
        Dim Colctr As Integer
        Dim MissingValue As Integer
        Dim bCopyRow As Boolean = False
        Dim RowCtr As Integer = 0
        Dim DeletedCtr As Integer
        Dim ctrRemovedRows As Integer
        Dim RowToDelete() As Integer
        Dim RowToDeleteCtr As Integer
        Dim RowId As Integer
        Dim ctr As Integer
        Dim thres_count As Integer
        Dim originaldataKeyList As IList
        Dim originaldataValueList As IList
        Dim originaldataAdjustCountList As IList
        Dim originaldataAdjustCountValueList As IList

        Dim RowThreshold As Integer
        Dim TotalNumberOfColumns As Integer

        Dim s As New System.Text.StringBuilder
        Dim msg As String

        TotalNumberOfColumns = ActualData.GetLength(1)

        originaldataKeyList = MissingList.GetKeyList
        originaldataValueList = MissingList.GetValueList

        originaldataAdjustCountList = _OrigRowsList.GetKeyList
        originaldataAdjustCountValueList = _OrigRowsList.GetValueList

        ' For example, 8 columns at 15 gives 120 / 100 = 1.2, rounded up to 2, so rows with 2 or
        ' more missing cells go. A threshold of 0 removes every incomplete row.
        RowThreshold = Math.Ceiling((ActualData.GetLength(1) * DelThreshold) / 100)

        Trace.WriteLine("Deleted rows:  " & CStr(ctrRemovedRows))

        ' This first pass only counts the rows to remove, skipping ids already in DeletedRows, so
        ' the arrays can be sized before copying.
        For ctr = 0 To MissingList.Count - 1
            RowId = originaldataKeyList(ctr)
            thres_count = MissingList.IndexOfKey(RowId)
            If originaldataValueList(MissingList.IndexOfKey(originaldataKeyList(ctr))) >= RowThreshold Then
                If IsNothing(DeletedRows) Or (Not IsNothing(DeletedRows) AndAlso Array.IndexOf(DeletedRows, RowId) < 0) Then
                    ctrRemovedRows = ctrRemovedRows + 1
                    Trace.WriteLine("Removing " & CStr(ctr) & " = " & CStr(RowId))
                Else
                    Trace.WriteLine("Already removed " & CStr(ctr) & " = " & CStr(RowId))
                End If
            End If
        Next

        Trace.WriteLine("Deleted rows:  " & CStr(ctrRemovedRows))
        Trace.Flush()

        If IsNothing(DeletedRows) Then
            DeletedCtr = 0
            ReDim Preserve DeletedRows(ctrRemovedRows - 1)
        Else
            DeletedCtr = DeletedRows.GetLength(0)
            ReDim Preserve DeletedRows(DeletedRows.GetLength(0) + ctrRemovedRows - 1)
        End If

        ReDim RowToDelete(ctrRemovedRows - 1)

        If ResultData Is Nothing Then
            Trace.WriteLine("Result is nothing")
            Trace.Flush()

        Else
            Trace.WriteLine("Result array:  " & CStr(ResultData.GetUpperBound(0)) & " x " & CStr(ResultData.GetUpperBound(1)))
            Trace.Flush()

        End If

        Trace.WriteLine("Data array:  " & CStr(ActualData.GetUpperBound(0)) & " x " & CStr(ActualData.GetUpperBound(1)))
        Trace.Flush()

        ' The result has as many rows as the original, less the counted removals.
        ReDim ResultData(ActualData.GetUpperBound(0) - ctrRemovedRows, ActualData.GetUpperBound(1))

        Trace.WriteLine("Result rows:  " & CStr(ResultData.GetUpperBound(0)) & " x " & CStr(ResultData.GetUpperBound(1)))
        Trace.Flush()

        ' Second pass: each over-threshold row is reported with the titles of its missing columns
        ' and recorded. Every other row is copied in order to the next RowCtr slot.
        For i = ActualData.GetLowerBound(0) To ActualData.GetUpperBound(0)

            If MissingList.ContainsKey(i) Then

                If originaldataValueList(MissingList.IndexOfKey(i)) >= RowThreshold Then

                    bCopyRow = False
                    s.Append("Row [" & RowTitles(i + 1) & "] missing values for")
                    For Colctr = _bActData.GetLowerBound(1) To _bActData.GetUpperBound(1)
                        If _bActData.GetValue(i, Colctr) = False Then
                            s.Append(" [" & ColumnTitles(Colctr + 1) & "]")
                        End If
                    Next

                    s.Append(". DELETED!" & vbNewLine)
                    ' The id stored is the _OrigRowsList key at position i, the same kind of id
                    ' MatchMissingRows stores.
                    DeletedRows(DeletedCtr) = originaldataAdjustCountList(i)
                    RowId = originaldataAdjustCountList(i)
                    ' The entry is removed by that key, falling back to i when the key is not
                    ' found.
                    thres_count = _MissingRowList.IndexOfKey(RowId)
                    If thres_count = -1 Then
                        thres_count = _MissingRowList.IndexOfKey(i)
                    End If
                    _MissingRowList.RemoveAt(thres_count)
                    DeletedCtr = DeletedCtr + 1
                    RowToDelete(RowToDeleteCtr) = i
                    RowToDeleteCtr = RowToDeleteCtr + 1
                Else
                    bCopyRow = True
                End If

            Else
                bCopyRow = True
            End If
            If bCopyRow Then

                Try
                    For Colctr = ActualData.GetLowerBound(1) To ActualData.GetUpperBound(1)
                        ResultData.SetValue(ActualData.GetValue(i, Colctr), RowCtr, Colctr)
                    Next
                Catch ex As Exception
                    Trace.WriteLine("DS01020 at " & CStr(i) & ", " & CStr(Colctr) & ": " & ex.Message)
                    Trace.Flush()
                End Try

                Trace.Flush()
                RowCtr = RowCtr + 1
            End If

        Next

        ' Removing from the highest position down keeps the lower positions valid.
        For i = RowToDelete.GetUpperBound(0) To 0 Step -1
            _OrigRowsList.RemoveAt(RowToDelete(i))
        Next

        ' Array.BinarySearch below requires sorted input.
        Array.Sort(DeletedRows)

        Dim copyBActData(,) As Boolean
        Dim ctrCBA As Integer

        ' Copies flags only for rows whose index is not a deleted id, so _bActData stays parallel
        ' to ResultData. The ctrCBA check stops the copy once the new array is full.
        ReDim copyBActData(ActualData.GetUpperBound(0) - DeletedRows.Length, _bActData.GetUpperBound(1))

        For i = _bActData.GetLowerBound(0) To ActualData.GetUpperBound(0)
            If Array.BinarySearch(DeletedRows, i) < 0 Then
                If ctrCBA <= copyBActData.GetUpperBound(0) Then
                    For Colctr = _bActData.GetLowerBound(1) To _bActData.GetUpperBound(1)
                        Try
                            copyBActData(ctrCBA, Colctr) = _bActData(i, Colctr)
                        Catch e As Exception
                            Trace.WriteLine("DS01050:  " & CStr(ctrCBA) & ", " & CStr(i) & ", " & CStr(Colctr))
                            Trace.Flush()
                        End Try
                    Next
                    ctrCBA = ctrCBA + 1
                End If
            End If
        Next

        _bActData = Nothing
        _bActData = copyBActData

        AddRowTitles()

        ' Adds one line per deleted row.
        SummaryInfo = SummaryInfo & s.ToString & vbNewLine

        Return ResultData

    End Function

    ''' <summary>
    ''' Rebuilds RowTitles from the _OrigRowsList values, leaving slot 0 blank. It runs after every
    ''' change to the row list so titles follow the data.
    ''' </summary>
    Private Sub AddRowTitles()

        Dim i As Integer

        Dim RowValues As IList
        RowValues = _OrigRowsList.GetValueList

        RowTitles = Nothing
        ReDim RowTitles(_OrigRowsList.Count)

        RowTitles(0) = ""

        For i = 1 To RowValues.Count
            RowTitles(i) = RowValues(i - 1)
        Next

    End Sub

    ''' <summary>
    ''' GetAverage writes into the passed array itself, one column at a time, so the returned
    ''' reference is the same array.
    ''' </summary>
    Private Function FillAverageValues(ByVal ActualData(,) As Double, ByVal bActualData(,) As Boolean) As Double(,)
        Dim avg As Double
        Dim j As Long
        Dim missingFound As Boolean = False

        For j = ActualData.GetLowerBound(1) To ActualData.GetUpperBound(1)
            avg = GetAverage(ActualData, bActualData, j, missingFound, True)
        Next

        Return ActualData

    End Function

    ''' <summary>
    ''' Sums the flagged cells as Decimal, divides by their count, and collects the indexes of the
    ''' missing rows. For example, a column of 2, missing, 4 gets 3 written at index 1. A column
    ''' with no flagged cell divides a Decimal by zero, which raises DivideByZeroException;
    ''' ImputeMissingValues reports it.
    ''' </summary>
    Private Function GetAverage(ByVal ColData(,) As Double, ByVal bColData(,) As Boolean, ByVal ColIndexForAvg As Long, ByRef IsMissingFound As Boolean, ByVal FillAvg As Boolean) As Double
        Dim i As Integer = 0
        Dim singleSum As Decimal
        Dim Avg As Double
        Dim singleCount As Integer
        Dim FoundMissing() As Long
        Dim iNewSize As Integer
        Dim s As New System.Text.StringBuilder

        FoundMissing = Nothing
        IsMissingFound = False

        For i = ColData.GetLowerBound(0) To ColData.GetUpperBound(0)
            If bColData.GetValue(i, ColIndexForAvg) = True Then
                singleSum = singleSum + ColData.GetValue(i, ColIndexForAvg)
                singleCount = singleCount + 1
            Else
                If FoundMissing Is Nothing Then
                    ReDim FoundMissing(0)
                    iNewSize = 0
                Else
                    iNewSize = FoundMissing.Length
                    ReDim Preserve FoundMissing(iNewSize)
                End If

                FoundMissing(iNewSize) = i
                IsMissingFound = True
            End If
        Next

        Avg = singleSum / singleCount

        If IsMissingFound And FillAvg Then
            ' The row numbers in the summary are zero-based data indexes.
            s.Append("Average for [" & ColumnTitles(ColIndexForAvg + 1) & "] is " & CStr(Avg) & ".  And filled at Row #")
            For i = FoundMissing.GetLowerBound(0) To FoundMissing.GetUpperBound(0)
                ColData.SetValue(Avg, FoundMissing.GetValue(i), ColIndexForAvg)
                s.Append(" [Row " & FoundMissing.GetValue(i) & "]")
            Next
            s.Append(".")
            SummaryInfo = SummaryInfo & s.ToString & vbNewLine
        End If

        Return Avg

    End Function

    ''' <summary>
    ''' Same in-place pattern as FillAverageValues, using GetMedian.
    ''' </summary>
    Private Function FillMedianValues(ByVal ActualData(,) As Double, ByVal bActData(,) As Boolean) As Double(,)

        Dim j As Long
        Dim medv As Double
        Dim missingFound As Boolean = False

        For j = ActualData.GetLowerBound(1) To ActualData.GetUpperBound(1)
            medv = GetMedian(ActualData, bActData, j, missingFound, True)
        Next

        Return ActualData

    End Function

    ''' <summary>
    ''' Collects the flagged values, sorts them and takes the middle. For example, 1,5,3,9 sorts to
    ''' 1,3,5,9, giving (3 + 5) / 2 = 4, while three values give the element at index 1. A column
    ''' with no flagged value leaves FoundNumber as Nothing, and Array.Sort then throws.
    ''' </summary>
    Private Function GetMedian(ByVal ColData(,) As Double, ByVal bColData(,) As Boolean, ByVal ColIndexForMedian As Long, ByRef IsMissingFound As Boolean, ByVal FillMedian As Boolean) As Double
        Dim i As Integer = 0
        Dim Medv As Double
        Dim FoundMissing() As Long
        Dim FoundNumber() As Double
        Dim NumberCount As Integer
        Dim iNewSize As Integer
        Dim s As New System.Text.StringBuilder

        FoundMissing = Nothing
        FoundNumber = Nothing

        IsMissingFound = False

        For i = ColData.GetLowerBound(0) To ColData.GetUpperBound(0)
            If bColData.GetValue(i, ColIndexForMedian) = True Then
                If FoundNumber Is Nothing Then
                    ReDim FoundNumber(0)
                    iNewSize = 0
                Else
                    iNewSize = FoundNumber.Length
                    ReDim Preserve FoundNumber(iNewSize)
                End If
                FoundNumber(iNewSize) = ColData.GetValue(i, ColIndexForMedian)
            Else
                If FoundMissing Is Nothing Then
                    ReDim FoundMissing(0)
                    iNewSize = 0
                Else
                    iNewSize = FoundMissing.Length
                    ReDim Preserve FoundMissing(iNewSize)
                End If

                FoundMissing(iNewSize) = i
                IsMissingFound = True
            End If
        Next

        Array.Sort(FoundNumber, 0, FoundNumber.Length)

        NumberCount = FoundNumber.Length

        If NumberCount Mod 2 = 0 Then
            ' NumberCount / 2 is a Double here, but it is whole for an even count, so it indexes
            ' exactly.
            Medv = (FoundNumber((NumberCount / 2) - 1) + FoundNumber((NumberCount / 2))) / 2
        Else
            Medv = FoundNumber(NumberCount \ 2)
        End If

        If IsMissingFound And FillMedian Then
            s.Append("Median for [" & ColumnTitles(ColIndexForMedian + 1) & "] is " & CStr(Medv) & ".  And filled at Row #")
            For i = FoundMissing.GetLowerBound(0) To FoundMissing.GetUpperBound(0)
                ColData.SetValue(Medv, FoundMissing.GetValue(i), ColIndexForMedian)
                s.Append(" [" & FoundMissing.GetValue(i) & "]")
            Next
            s.Append(".")
            SummaryInfo = SummaryInfo & s.ToString & vbNewLine
        End If

        Return Medv

    End Function

    ''' <summary>
    ''' Listwise deletion defaults to 15 percent of a row's columns.
    ''' </summary>
    Public Sub New()
        deletionThreshold = 15
    End Sub

End Class
