' Fills gaps in a numeric table by ordinary least-squares regression, one column at a time. The
' constructor takes the data, a Boolean mask of which cells hold real values, a row list and
' titles; Execute runs GetMissingColList to count gaps per row and per column, and for each gapped
' column splits the data into rows with gaps (GetMissingData) and complete rows (GetFullData).
' FillMissingValues fits that column on all the others over the complete rows through
' GetCoefficients, scores the fit with GetRSquare, asks the user what to do when it falls short,
' and hands the coefficients to CalculateMissingValues, which writes predictions into ResultData
' and updates the mask. MissingRowList, _MissingData and ResultData are shared by these steps, and
' the key order of MissingRowList must match the row order of the gap data.
Imports DotNetMatrix
Imports System
Public Class MultipleRegression
    ''' <summary>
    ''' Matrix form of the input built by the constructor; the fit itself works on ResultData and on
    ''' fresh matrices made in GetCoefficients.
    ''' </summary>
    Public RegData As DotNetMatrix.Matrix
    ''' <summary>
    ''' Same shape as ResultData: False marks a missing cell, and CalculateMissingValues flips each
    ''' filled cell to True.
    ''' </summary>
    Public ActDataInBool(,) As Boolean
    ''' <summary>
    ''' Assigned the caller's array itself, as arrays are reference types, so imputed values also
    ''' land in the caller's data; set to Nothing when the user aborts with no output.
    ''' </summary>
    Public ResultData(,) As Double
    ''' <summary>
    ''' Row index to number of missing cells in that row; rebuilt by GetMissingColList, pruned of
    ''' zero counts in GetMissingData and decremented in CalculateMissingValues when UseImputed is
    ''' True.
    ''' </summary>
    Public MissingRowList As SortedList
    ''' <summary>
    ''' Set by FillMissingValues; True only when the user picks ReTry in the poor-fit dialog.
    ''' </summary>
    Public bRetryWithOtherTask As Boolean = False

    Private _MissingData(,) As Double
    Private _FullData(,) As Double
    ''' <summary>
    ''' Column index to number of missing cells, filled by GetMissingColList; its sorted keys fix
    ''' the order in which columns are imputed.
    ''' </summary>
    Private _MissingColList As New SortedList
    ''' <summary>
    ''' Starts as Continue so Execute keeps looping until a poor-fit dialog returns an abort or
    ''' retry choice.
    ''' </summary>
    Private _PoorFitSelected As enPoorFitOptions = enPoorFitOptions.Continue
    Private _ColumnTitles() As String
    Public SummaryInfo As String
    Private _RowTitles() As String
    'Default constructor

    Public Sub New()

    End Sub
    Public Sub New(ByVal ActualData As Double(,), _
                    ByVal ActualDataInBoolean As Boolean(,), _
                    ByVal RowMissingList As SortedList, _
                    ByVal RowTitles() As String, _
                    ByVal ColTitles() As String)
        RegData = New DotNetMatrix.Matrix(ActualData)
        ResultData = ActualData
        ActDataInBool = ActualDataInBoolean
        MissingRowList = RowMissingList
        _RowTitles = RowTitles
        _ColumnTitles = ColTitles
    End Sub
    ''' <summary>
    ''' Imputes each column that has gaps, lowest index first; RSquare is the lowest fit accepted
    ''' without asking the user. With UseImputed False the split into rows with and without gaps is
    ''' made once, so every fit uses the same complete rows; with True it is redone before each
    ''' column, so a row whose gaps are all filled joins the complete rows for later fits. Returns
    ''' ResultData, which is Nothing after AbortWithNoOutput.
    ''' </summary>
    Public Function Execute(ByVal RSquare As Double, ByVal UseImputed As Boolean) As Double(,)
        Dim i, xRowCount, xColCount As Integer
        Dim RegMissingRowList() As Integer
        Dim bFirstTime As Boolean = True

        GetMissingColList()

        For i = 0 To _MissingColList.Count - 1
            If UseImputed Or bFirstTime Then
                _MissingData = GetMissingData(ResultData, MissingRowList)
                _FullData = GetFullData(ResultData, MissingRowList)
                bFirstTime = False
            End If
            ' Key i is the column index itself, not a position; e.g. gaps only in columns 0 and 2
            ' give keys 0 and 2.
            xColCount = CInt(_MissingColList.GetKeyList()(i))
            RegMissingRowList = Nothing
            ' Collects the rows with a gap in this column in ascending order, growing the array
            ' one slot at a time so its length equals the gap count; CalculateMissingValues pairs
            ' these entries in order with the matching rows of MissingData.
            For xRowCount = 0 To ResultData.GetUpperBound(0)
                If Not ActDataInBool(xRowCount, xColCount) Then
                    If RegMissingRowList Is Nothing Then
                        ReDim RegMissingRowList(0)
                    Else
                        ReDim Preserve RegMissingRowList(RegMissingRowList.Length)
                    End If
                    RegMissingRowList(RegMissingRowList.Length - 1) = xRowCount
                End If
            Next
            FillMissingValues(xColCount, _MissingData, _FullData, RSquare, UseImputed, RegMissingRowList)
            ' An abort or retry choice ends the run at once and leaves later columns unfilled;
            ' Continue moves on to the next column.
            Select Case _PoorFitSelected
                Case enPoorFitOptions.AbortWithNoOutput, enPoorFitOptions.AbortWithOutputSoFar, enPoorFitOptions.ReTry
                    Return ResultData
            End Select
        Next
        Return ResultData
    End Function

    ''' <summary>
    ''' One pass over every cell counts gaps per row into a fresh MissingRowList and per column into
    ''' _MissingColList; e.g. gaps at (1,2), (3,0) and (3,2) give rows {1:1, 3:2} and columns {0:1,
    ''' 2:2}.
    ''' </summary>
    Private Sub GetMissingColList()
        Dim x, y, RowIncr As Integer

        MissingRowList = Nothing
        MissingRowList = New SortedList
        For x = 0 To ResultData.GetUpperBound(1)
            'Changes to the structure used for storing information about the missing values
            'Structure should be rowid, Array of colids, based on column only structure

            For y = 0 To ResultData.GetUpperBound(0)
                If Not ActDataInBool(y, x) Then
                    RowIncr = RowIncr + 1
                    If Not MissingRowList.ContainsKey(y) Then
                        MissingRowList.Add(y, 1)
                    Else
                        MissingRowList.Item(y) = CInt(MissingRowList.Item(y)) + 1
                    End If
                End If
            Next
            If (RowIncr > 0) Then
                _MissingColList.Add(x, RowIncr)
            End If
            ' RowIncr counts per column, so it is cleared after each column; it starts at 0 by the
            ' language default.
            RowIncr = 0
        Next
    End Sub
    ''' <summary>
    ''' Copies, in ascending key order, every row still listed with a gap into a new array, so row k
    ''' of the result is key k of MissingRowList; CalculateMissingValues relies on that alignment.
    ''' </summary>
    Private Function GetMissingData(ByVal ActualData As Double(,), ByVal MissingRowList As SortedList) As Double(,)
        Dim xRowCount, xColCount As Integer
        Dim xSelectedRow, xTempCount As Integer
        Dim MissingData As Double(,)

        ' Walking backwards lets RemoveAt drop rows whose count has reached 0 without shifting
        ' positions not yet checked; such counts come from the decrements made when UseImputed is
        ' True.
        For xRowCount = MissingRowList.Count - 1 To 0 Step -1
            If MissingRowList.Item(MissingRowList.GetKeyList()(xRowCount)) <= 0 Then
                MissingRowList.RemoveAt(xRowCount)
            End If
        Next
        ReDim MissingData(MissingRowList.Count - 1, ActualData.GetUpperBound(1))
        For xRowCount = 0 To MissingRowList.Count - 1
            xSelectedRow = CInt(MissingRowList.GetKeyList()(xRowCount))

            For xColCount = 0 To ActualData.GetUpperBound(1)
                MissingData.SetValue(ActualData.GetValue(xSelectedRow, xColCount), xTempCount, xColCount)
            Next
            xTempCount = xTempCount + 1
        Next
        Return MissingData
    End Function
    ''' <summary>
    ''' Keeps the rows not keyed in MissingRowList, in their original order; with 5 rows and 2
    ''' listed the upper bound is 4 - 2 = 2, i.e. 3 rows. FullColumnOuter is the next free row of
    ''' FullData despite its name.
    ''' </summary>
    Private Function GetFullData(ByVal ActualData As Double(,), ByVal MissingRowList As SortedList) As Double(,)
        Dim FullRowIncr, FullColumnOuter, FullColumnMax, FullRowIterator, FullColumnIterator As Integer
        Dim dTemp As Double
        Dim FullData As Double(,)

        FullRowIncr = ActualData.GetUpperBound(0) - MissingRowList.Count
        FullColumnMax = ActualData.GetUpperBound(1)

        ReDim FullData(FullRowIncr, FullColumnMax)

        'This block of code will identify the full data
        For FullRowIterator = 0 To ActualData.GetUpperBound(0)
            If Not MissingRowList.GetKeyList.Contains(FullRowIterator) Then
                For FullColumnIterator = 0 To ActualData.GetUpperBound(1)
                    dTemp = CDbl(ActualData.GetValue(FullRowIterator, FullColumnIterator))
                    FullData.SetValue(dTemp, FullColumnOuter, FullColumnIterator)
                Next
                FullColumnOuter += 1
            End If
        Next
        Return FullData
    End Function
    ''' <summary>
    ''' Fits the gap column against every other column over the complete rows, checks the fit, and
    ''' only then fills the gaps; on a poor fit the user's choice in frmRegressionPoorFitOptions
    ''' decides whether to stop, retry or go on.
    ''' </summary>
    Private Sub FillMissingValues(ByVal ImputeColumnIndex As Integer, _
                                  ByVal MissingData(,) As Double, _
                                  ByVal FullData(,) As Double, _
                                  ByVal RSquare As Double, _
                                  ByVal UseImputed As Boolean, _
                                  ByVal EmptyRowList() As Integer)
        Dim Coefficients(,) As Double
        Dim dRSquare As Double
        Dim IterateRows, IterateColumns, ReducedColumn, ReducedRow As Integer
        Dim ReducedFullData(,) As Double
        Dim ReducedMissingData(,) As Double
        Dim RSquarePrompt As frmRegressionPoorFitOptions

        ReducedRow = FullData.GetUpperBound(0)
        ReducedColumn = FullData.GetUpperBound(1)
        ' The design matrix has as many columns as FullData: column 0 is the constant 1 for the
        ' intercept and the rest hold the other columns in their original order, e.g. imputing
        ' column 1 of columns 0 to 2 gives [1, col0, col2].
        ReDim ReducedFullData(ReducedRow, ReducedColumn)
        ReDim ReducedMissingData(ReducedRow, 0)
        For IterateRows = 0 To ReducedRow
            ReducedFullData.SetValue(1, IterateRows, 0)
        Next

        ReducedColumn = 1

        For IterateRows = 0 To FullData.GetUpperBound(0)
            ReducedColumn = 1
            For IterateColumns = 0 To FullData.GetUpperBound(1)
                If ImputeColumnIndex <> IterateColumns Then
                    ReducedFullData.SetValue(FullData.GetValue(IterateRows, IterateColumns), IterateRows, ReducedColumn)
                    ReducedColumn = ReducedColumn + 1
                End If
            Next
        Next

        'Create matrix with the independent variables
        'Create matrix with the dependent variable
        For IterateRows = 0 To ReducedRow
            ' The gap column of the complete rows is the dependent variable.
            ReducedMissingData(IterateRows, 0) = CDbl(FullData.GetValue(IterateRows, ImputeColumnIndex))
        Next

        Coefficients = GetCoefficients(ReducedFullData, ReducedMissingData)
        dRSquare = GetRSquare(ReducedFullData, ReducedMissingData, Coefficients)

        'Check RSquare with parameter

        If dRSquare < RSquare Then
            'This is the block of code when the value is less than required RSquare percentage
            RSquarePrompt = New frmRegressionPoorFitOptions
            ' Titles are read one place past the data column index, so data column 0 is reported
            ' with the title at index 1.
            RSquarePrompt.PoorFitFor = "Current Regression for " & vbCrLf & _ColumnTitles(ImputeColumnIndex + 1) & vbCrLf & " is having poor fit."
            RSquarePrompt.ShowDialog()
            _PoorFitSelected = RSquarePrompt.PoorFitOption
            RSquarePrompt.Dispose()

            Select Case _PoorFitSelected
                Case enPoorFitOptions.AbortWithNoOutput
                    bRetryWithOtherTask = False
                    ResultData = Nothing 'This is just for readability purpose
                    Exit Sub
                Case enPoorFitOptions.AbortWithOutputSoFar
                    bRetryWithOtherTask = False
                    Exit Sub
                Case enPoorFitOptions.ReTry
                    ' Abort and retry both leave this column unfilled; Execute returns at once
                    ' because _PoorFitSelected keeps the choice.
                    bRetryWithOtherTask = True
                    Exit Sub
                Case enPoorFitOptions.Continue
                    bRetryWithOtherTask = False
            End Select
        End If
        ' Reached when the fit meets RSquare or the user chose Continue.
        CalculateMissingValues(ImputeColumnIndex, MissingData, Coefficients, EmptyRowList, UseImputed)
    End Sub
    ''' <summary>
    ''' Least squares by the normal equations, coefficients = (X'X)^-1 X'y, returned as a one-column
    ''' array whose row 0 is the intercept and whose later rows follow the predictor columns of dX.
    ''' </summary>
    Private Function GetCoefficients(ByVal dX(,) As Double, ByVal dY(,) As Double) As Double(,)
        Dim MatrixX, MatrixXTranspose, MatrixXTransMultiplyMatrixX As DotNetMatrix.Matrix
        Dim MatrixXTransMultiplyMatrixXInvert, MatrixXTranspMultiplyMatrixY, MatrixOfCoefficients As DotNetMatrix.Matrix
        Dim MatrixY As DotNetMatrix.Matrix
        Dim matTest As DotNetMatrix.GeneralMatrix

        MatrixX = New DotNetMatrix.Matrix(dX)
        MatrixY = New DotNetMatrix.Matrix(dY)

        MatrixXTranspose = MatrixX.Transpose
        MatrixXTransMultiplyMatrixX = MatrixXTranspose.Multiply(MatrixX)
        'Check for singularity

        matTest = New DotNetMatrix.GeneralMatrix(MatrixXTransMultiplyMatrixX.ColumnPackedCopy, MatrixXTransMultiplyMatrixX.RowDimension)

        ' Only an exactly zero determinant stops the fit, passing the message below to the caller;
        ' a column with no variance among the complete rows duplicates the constant column and
        ' produces this.
        If matTest.Determinant = 0 Then
            Throw New Exception("Cannot perform internal operations for multiple regression.  Check your data for a column with 0 variance among complete rows, or use Average or Median to impute values.")
        End If

        MatrixXTransMultiplyMatrixXInvert = MatrixXTransMultiplyMatrixX.Inverse

        MatrixXTranspMultiplyMatrixY = MatrixXTranspose.Multiply(MatrixY)

        MatrixOfCoefficients = MatrixXTransMultiplyMatrixXInvert.Multiply(MatrixXTranspMultiplyMatrixY)

        Return MatrixOfCoefficients.Array
    End Function
    ''' <summary>
    ''' Returns 1 - SSE/SST, with both sums divided by the row count, which cancels. E.g. Y of 1, 2,
    ''' 3 has mean 2 and squared deviations summing to 2; predictions 1, 2, 3 give SSE 0 and R
    ''' squared 1, while predicting 2 for each row gives SSE 2 and R squared 0.
    ''' </summary>
    Private Function GetRSquare(ByVal dX(,) As Double, ByVal dY(,) As Double, ByVal dCoeffs(,) As Double) As Double
        Dim YBar, SumOfSquareError, VarianceOfY As Double
        Dim SumOfY, YByN, Residual, Estimator, RSquare As Double
        Dim YIterate, DataCount As Integer
        Dim MyCoefficients, MyX, MyMultiplication As DotNetMatrix.Matrix

        'Calculate mean of Y
        For YIterate = 0 To dY.GetUpperBound(0)
            SumOfY += dY(YIterate, 0)
            DataCount += 1
        Next
        YBar = SumOfY / DataCount
        'End of mean calculation

        'Calculate the sum of squared deviations of Y from its mean
        For YIterate = 0 To dY.GetUpperBound(0)
            Residual = dY(YIterate, 0) - YBar
            VarianceOfY += (Residual * Residual)
        Next
        ' If every Y is equal this is 0, so the final ratio is NaN or infinite; NaN compares false
        ' against RSquare in FillMissingValues and no prompt appears, while a positive error gives
        ' negative infinity and does prompt.
        YByN = VarianceOfY / DataCount
        'Now the VarianceOfY has the sum of diff square values and YByN has the original variance of Y
        'Now if RSquare is 1 the relationship is perfect and 0 is complete random relationship

        'Calculate Residual

        'Each element of the matrix of dX * Coefficient matrix needs to be subtracted from each corresponding Yvalue
        MyX = New DotNetMatrix.Matrix(dX)
        MyCoefficients = New DotNetMatrix.Matrix(dCoeffs)
        MyMultiplication = MyX.Multiply(MyCoefficients)
        'Matrix set to nothing
        MyX = Nothing
        MyCoefficients = Nothing
        For YIterate = 0 To dY.GetUpperBound(0)
            ' Residual of each complete row against its fitted value, X times the coefficients.
            Estimator = dY(YIterate, 0) - MyMultiplication.Array(YIterate, 0)
            SumOfSquareError += (Estimator * Estimator)
        Next
        VarianceOfY = SumOfSquareError / DataCount
        RSquare = 1 - (VarianceOfY / YByN)
        Return RSquare
    End Function
    ''' <summary>
    ''' Predicts each gap in ImputeColumnIndex as intercept plus the sum of coefficient times value
    ''' over the row's other columns, writes it to ResultData at the row taken from EmptyRowList,
    ''' and marks that cell present.
    ''' </summary>
    Private Sub CalculateMissingValues(ByVal ImputeColumnIndex As Integer, _
                                       ByVal MissingData(,) As Double, _
                                       ByVal Coefficients(,) As Double, _
                                       ByVal EmptyRowList() As Integer, _
                                       ByVal UseImputed As Boolean)
        Dim dSum As Double
        Dim dIntercept As Double = Coefficients(0, 0)
        Dim TempRow, MissingRowCount, TempCol, TempInnerCount As Integer

        ' TempRow walks the coefficient rows; row 0 is the intercept, so predictor coefficients
        ' start at 1 and advance only on columns other than the imputed one, matching the column
        ' order built in FillMissingValues.
        TempRow = 1

        For MissingRowCount = 0 To MissingData.GetUpperBound(0)
            Dim dResult As Double
            ' Only a cell that ActDataInBool marks missing counts as a gap; the k-th such row is
            ' paired with EmptyRowList(k).
            If Not ActDataInBool(CInt(MissingRowList.GetKeyList()(MissingRowCount)), ImputeColumnIndex) Then
                TempRow = 1
                For TempCol = 0 To MissingData.GetUpperBound(1)
                    If TempCol <> ImputeColumnIndex Then
                        ' E.g. intercept 2 with coefficients 0.5 and 3 for predictor values 4 and
                        ' 1 gives 2 + 2 + 3 = 7.
                        dSum = dSum + (MissingData(MissingRowCount, TempCol) * Coefficients(TempRow, 0))
                        TempRow = TempRow + 1
                    End If
                Next
                dResult = dSum + dIntercept

                ' Without UseImputed the prediction also goes into MissingData, which is the same
                ' array as _MissingData, so later columns use it as a predictor; with UseImputed
                ' the row's gap count drops instead, and at 0 the next GetMissingData moves the
                ' row into the complete rows.
                If Not UseImputed Then
                    MissingData(MissingRowCount, ImputeColumnIndex) = dResult
                Else
                    MissingRowList(EmptyRowList(TempInnerCount)) = MissingRowList(EmptyRowList(TempInnerCount)) - 1
                End If

                ' A failed write is only traced; the cell is still marked present below and the
                ' pairing index still advances.
                Try
                    ResultData(EmptyRowList(TempInnerCount), ImputeColumnIndex) = dResult
                Catch ex As Exception
                    Trace.WriteLine(ex.Message)
                    Trace.WriteLine("In column " & ImputeColumnIndex & " had an error after filling " & TempInnerCount)
                    Trace.Flush()
                    Trace.WriteLine("Was for row " & EmptyRowList(TempInnerCount))
                    Trace.Flush()
                End Try
                ActDataInBool(EmptyRowList(TempInnerCount), ImputeColumnIndex) = True
                ' dSum is cleared for the next row and TempInnerCount moves to the next entry of
                ' EmptyRowList.
                dSum = 0
                TempInnerCount += 1
            End If
        Next
    End Sub

End Class
