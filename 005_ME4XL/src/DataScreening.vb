' Screens a numeric matrix, with rows as observations and columns as variables, and removes
' columns the user confirms through dialogs. ScreenData runs a staged loop: a determinant and
' eigenvalue check with a variance test, then a pairwise correlation test, then a stop.
' VarianceTest must run before CorrelationTest because it builds the deviation and variance arrays
' that the correlation code reuses. Those arrays keep the column layout from before any removal,
' so CurrentColumnOf maps their columns onto the possibly narrower _CurrData. Each stage sets
' DataScreeningResult and the shared _AbortProcessing flag, and may replace _CurrData,
' ColumnTitles and ColsDeleted.
Imports System.Diagnostics.Trace
Imports ME4XL.PrefMDSDataTypes
Imports System.Windows.Forms
Imports MEXLgui

''' <summary>
''' AutoDual makes the runtime generate a dual COM interface, so COM clients can reach the public
''' fields and methods of this class.
''' </summary>
<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
Public Class DataScreening
    '-------------------------------------------------------------
    'coded from old mdsclib2 for m6.
    '
    'VB verison of fortran subroutine COSCREEN(RDATA,NPP,NS,XDSCREEN,RMESSAGE)
    '
    'List of options:
    '       	Input				Result
    ' 	---------------------	--------------------------------
    '       0.  Zero Determinant            zero determinant of covariance matrix
    '       1.	Low Variance			very low variance column
    '       2.	Columnwise Collinearity         collinear columns
    '       3.	Columnwise Collinearity         linear dependency on one other var
    '       4.	Rowwise Collinearity            collinear rows
    '       5.	Columnwise Collinearity         one var lin combo of a subset
    '       6.	Rowwise Collinearity            one var lin combo of a subset
    '       7.	Columnwise Collinearity         one var lin combo of a subset and lin dep
    '       8.   	columnwise collinearity         too many columns
    '
    'PUBLIC INTERFACE:  call cScreen.setindata to indata
    '                   call screen
    '                   outdata = cScreen.outdata
    '-------------------------------------------------------------

#Region "Public Properties"
    ''' <summary>
    ''' Rows are observations and columns are variables. ScreenData starts its working matrix from
    ''' this same array reference.
    ''' </summary>
    Public InputData(,) As Double
    ''' <summary>
    ''' Index 0 holds a leading title, and data column j is titled at index j + 1. Every title
    ''' lookup therefore adds one, and every rebuild carries element 0 over first.
    ''' </summary>
    Public ColumnTitles() As String
    Public RowTitles() As String
    ''' <summary>
    ''' Set when a run finishes normally, or when the user chooses OutputResultAndAbort. If
    ''' ScreenData catches an exception, this field keeps its previous value.
    ''' </summary>
    Public OutData(,) As Double
    ''' <summary>
    ''' CheckDetAndEigenRation reports trouble when the determinant of its product matrix is below
    ''' this value.
    ''' </summary>
    Public determinantTolerance As Double
    ''' <summary>
    ''' A column is flagged when its variance is at or below this value. Because the test is &lt;=,
    ''' a tolerance of 0 still catches a constant column, whose variance is exactly 0.
    ''' </summary>
    Public varianceTolerance As Double
    ''' <summary>
    ''' A pair is flagged when |r| lies within this distance of 1. For example, with 0.01, r =
    ''' -0.995 is flagged, because ||-0.995| - 1| = 0.005.
    ''' </summary>
    Public correlationTolerance As Double
    ''' <summary>
    ''' Only consulted after the determinant test has already failed. It decides which result is
    ''' reported, not whether one is reported.
    ''' </summary>
    Public eigenRatioMax As Double
    Public DataScreeningResult As enDataScreenOutput
''' <summary>
''' Holds zero-based column indices while screening runs. VarianceTest appends every low-variance
''' column, whether removed or kept, and CorrelationTest appends the columns the user picks.
''' ScreenData adds one to each entry at the end. Nothing here clears the list, so repeated runs on
''' one instance keep adding to it.
''' </summary>
Public ColsDeleted As New List(Of Integer)

    '-------------------------------------------------------------
    ' enModel -- enumeration that contains the different ME flavors that are currently supported
    '-------------------------------------------------------------
    Public Enum enModel
        None = 0
        ''' <summary>
        ''' VarianceTest checks for this value and returns right after computing deviations, with no
        ''' prompts and no removal.
        ''' </summary>
        ClusterSegmentation = 100
        ClusterDiscrimination = 120
        PositioningPerceptual = 200
        PositioningPreference = 220
        PositioningPreferenceSeg = 240
    End Enum

    ''' <summary>
    ''' These are the stages of the ScreenData loop, in the order they run. Each Case sets the next
    ''' stage.
    ''' </summary>
    Public Enum enTest
        Variance = 0
        Correlation = 1
        Collinearity = 2
    End Enum
    ''' <summary>
    ''' Matches ColsDeleted by position for the entries VarianceTest appends. True means the column
    ''' is to be removed; False means it was listed but kept. CurrentColumnOf reads it by the same
    ''' positions.
    ''' </summary>
    Public bColsDeleted() As Boolean
#End Region

#Region "Private Properties and Declarations"
    ''' <summary>
    ''' _CurrData is replaced, not edited, when columns go. The two deviation arrays keep the layout
    ''' _CurrData had when VarianceTest last ran.
    ''' </summary>
    Private _CurrData(,) As Double, _X_Minus_XBar(,) As Double, _SqrOf_X_Minus_XBar(,) As Double
    ''' <summary>
    ''' These are population variances, meaning sums of squared deviations divided by the row count,
    ''' one per column of _X_Minus_XBar.
    ''' </summary>
    Private _Variances() As Double
    ''' <summary>
    ''' Shared by all stages. Each stage decides whether to set it, and ScreenData leaves its loop
    ''' once it is True.
    ''' </summary>
    Private _AbortProcessing As Boolean
''' <summary>
''' Two rows per flagged pair. Row 0 is the earlier column and row 1 the later one, both numbered as
''' columns of _CurrData.
''' </summary>
Private _BadCorrelation(,) As Integer
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Assigns the arguments straight to the public fields, so the caller's arrays become this
    ''' object's data. Call it before ScreenData.
    ''' </summary>
    Public Overridable Sub SetInputData(ByVal Data As Object, ByVal rTitles As Object, ByVal cTitles As Object)
        InputData = Data
        RowTitles = rTitles
        ColumnTitles = cTitles
    End Sub

    ''' <summary>
    ''' Uses enModel.None, so VarianceTest prompts for each low-variance column.
    ''' </summary>
    Public Overridable Sub ScreenData()
        ScreenData(enModel.None)
    End Sub

    ''' <summary>
    ''' Runs the stages in order and publishes the surviving columns as OutData. On failure it
    ''' reports the exception in the trace and in a message box instead of rethrowing.
    ''' </summary>
    Public Overridable Sub ScreenData(ByVal model As enModel)
        Dim e As enTest, col As Integer
        Try
            e = enTest.Variance
            ' Array assignment shares the reference. The stages never write into _CurrData in
            ' place, because they build new arrays when removing columns, so InputData keeps its
            ' values.
            _CurrData = InputData
            ' An upper bound of 0 means exactly one row. With a single observation there is no
            ' spread to test, so the data is returned unchanged.
            If InputData.GetUpperBound(0) = 0 Then
                OutData = InputData
                Exit Sub
            End If
            Do
                Select Case e
                    Case enTest.Variance
                        WriteLine("    DS for Variance")
                        Flush()
                        ' This flag holds only if VarianceTest leaves it alone. That happens on
                        ' the ClusterSegmentation path, while most of its other paths assign the
                        ' flag themselves.
                        If CheckDetAndEigenRation(_CurrData) Then
                            _AbortProcessing = True
                        End If
                        VarianceTest(model)
                        e = enTest.Correlation
                    Case enTest.Correlation
                        WriteLine("    DS for Correlation")
                        Flush()
                        CorrelationTest()
                        e = enTest.Collinearity
                    Case enTest.Collinearity
                        ' Reaching this stage only ends the loop, so at most one pass of the
                        ' variance and correlation tests runs per call.
                        _AbortProcessing = True
                End Select
            Loop Until _AbortProcessing = True
            ' Shifts the indices to the ColumnTitles numbering. For example, a removed data column
            ' 2 is reported as 3, the index of its title.
            For col = 0 To ColsDeleted.Count - 1
                ColsDeleted(col) += 1
            Next col

            OutData = _CurrData
        Catch ex As Exception
            ' The exception is written to the trace and then shown to the user. OutData is not
            ' updated on this path.
            WriteLine("DS Exception: " & ex.Message())
            WriteLine("       DS Ex: " & ex.StackTrace)
            If ex.InnerException IsNot Nothing Then
                WriteLine("       DS Ex: " & ex.InnerException.Message)
            End If
            MessageBox.Show(ex.Message, "Screen Data Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Returns the mean of each column, dividing the sum by the row count. Given squared
    ''' deviations, this yields population variances. For example, a column holding 1 and 3 averages
    ''' to 2.
    ''' </summary>
    Private Function GetAverages(ByVal Data(,) As Double) As Double()
        Dim j, N As Integer, i As Integer, av() As Double, sum As Double
        ReDim av(Data.GetUpperBound(1))
        N = Data.GetLength(0)
        For i = 0 To Data.GetUpperBound(1)
            sum = 0
            For j = 0 To Data.GetUpperBound(0)
                sum += Data(j, i)
            Next j
            av(i) = sum / N
        Next i
        Return av
    End Function
    ''' <summary>
    ''' Fills only entries below the diagonal, X(later, earlier), indexed by column of _CurrData and
    ''' skipping columns in ColsDeleted. CorrelationTest reads them in that orientation.
    ''' </summary>
    Private Function GetCorrelations() As Double(,)
        Dim ncols As Integer, X As Double(,), col1 As Integer, col2 As Integer, _
            r As Double, r1 As Integer, r2 As Integer

        ' ncols is an upper bound, so X gets one row and one column per current column of
        ' _CurrData.
        ncols = (_CurrData.GetUpperBound(1))

        ReDim X(ncols, ncols)
        Dim xcol1 As Integer = 0, xcol2 As Integer = 0
        ' Walks the deviation columns in their pre-removal layout. Any index listed in ColsDeleted
        ' is skipped, including low-variance columns the user kept.
        For col1 = 0 To _X_Minus_XBar.GetUpperBound(1)
            If Not ColsDeleted.Contains(col1) Then
                xcol1 = xcol2 + 1
                For col2 = col1 + 1 To _X_Minus_XBar.GetUpperBound(1)
                    If Not ColsDeleted.Contains(col2) Then
                        r = GetCorrelation(col1, col2, _Variances(col1), _Variances(col2))
                        ' Flags a pair when |r| is within correlationTolerance of 1. Both strong
                        ' positive and strong negative correlation qualify.
                        If Math.Abs(Math.Abs(r) - 1) < Me.correlationTolerance Then
                            If IsNothing(_BadCorrelation) Then
                                ' ReDim Preserve can change only the last dimension. That is why
                                ' each pair is stored as a column of two entries.
                                ReDim _BadCorrelation(1, 0)
                            Else
                                ReDim Preserve _BadCorrelation(1, _BadCorrelation.GetLength(1))
                            End If
                            ' Both indices are mapped to _CurrData numbering, so CorrelationTest
                            ' can use them on the current data and titles.
                            _BadCorrelation(0, _BadCorrelation.GetUpperBound(1)) = CurrentColumnOf(col1)
                            _BadCorrelation(1, _BadCorrelation.GetUpperBound(1)) = CurrentColumnOf(col2)
                        End If
                        ' Only entries with the later column as the row are written. The other
                        ' half of X stays 0.
                        X(CurrentColumnOf(col2), CurrentColumnOf(col1)) = r : xcol1 = xcol1 + 1
                    End If
                Next col2
                xcol2 = xcol2 + 1
            End If
        Next col1
        GetCorrelations = X
    End Function

    ''' <summary>
    ''' Computes the Pearson correlation from the deviation matrix. For example, deviations x = [-1,
    ''' 1] and y = [-2, 2] give covariance (2 + 2) / 2 = 2, variances 1 and 4, and r = 2 / (1 × 2) =
    ''' 1.
    ''' </summary>
    Private Function GetCorrelation(ByVal X As Integer, ByVal Y As Integer, ByVal XVariance As Double, ByVal YVariance As Double) As Double
        Dim r As Double, covariance As Double, stddevX As Double, stddevY As Double, i As Integer
        ' Dividing by the row count matches how GetAverages produced the variances, so r stays
        ' between -1 and 1. A zero-variance column gives 0/0, which is NaN in Double arithmetic.
        ' NaN never passes the tolerance comparison in GetCorrelations.
        Dim nobs As Integer = (_X_Minus_XBar.GetLength(0))
        For i = 0 To _X_Minus_XBar.GetUpperBound(0)
            covariance += _X_Minus_XBar(i, X) * _X_Minus_XBar(i, Y)
        Next i

        covariance = covariance / nobs
        stddevX = Math.Sqrt(XVariance)
        stddevY = Math.Sqrt(YVariance)
        r = covariance / (stddevX * stddevY)
        Return r
    End Function

    ' Maps a column of the data the deviations were taken from to its column in _CurrData.
    Private Function CurrentColumnOf(ByVal col As Integer) As Integer
        Dim k As Integer, removed As Integer = 0
        ' Equal widths mean no column has been removed since the deviations were taken, so the
        ' numbering is the same.
        If _CurrData.GetLength(1) = _X_Minus_XBar.GetLength(1) Then Return col
        ' Counts the listed columns before col that were actually removed. For example, with
        ' ColsDeleted = [1, 3], bColsDeleted = [True, False] and col = 4, only index 1 counts, so
        ' the result is 3.
        For k = 0 To ColsDeleted.Count - 1
            If ColsDeleted(k) < col AndAlso bColsDeleted(k) Then removed += 1
        Next k
        Return col - removed
    End Function

    ''' <summary>
    ''' Returns True when the determinant of the product falls below determinantTolerance, and sets
    ''' DataScreeningResult to say why. On a False result, DataScreeningResult is left unchanged and
    ''' the eigenvalue ratio is not used.
    ''' </summary>
    Private Function CheckDetAndEigenRation(ByVal Data(,) As Double) As Boolean
        Dim tempMat As Matrix, xtxMat As Matrix
        Dim xdata(,) As Double = Data
        Dim ld As LUDecomposition, det As Double, Eig As EigenvalueDecomposition
        Dim EigRatio As Double
        WriteLine("        Checking Determinant and Eigenvalue ratio")
        Flush()
        tempMat = New Matrix(xdata)
        xtxMat = tempMat.Transpose()
        ' The product is xtxMat, the result of Transpose, times the data. It is formed again below
        ' for the eigenvalue step.
        ld = New LUDecomposition(xtxMat.Multiply(tempMat))
        det = ld.Determinant
        Eig = New EigenvalueDecomposition
        Eig.InData = xtxMat.Multiply(tempMat).Array
        Eig.Execute()
        ' The ratio is the square root of the largest reported eigenvalue over the smallest. For
        ' example, eigenvalues 100 and 1 give a ratio of 10.
        EigRatio = Math.Sqrt(Eig.MaxEigenvalue / Eig.MinEigenvalue)
        If det < Me.determinantTolerance Then
            DataScreeningResult = enDataScreenOutput.ZeroDeterminant
            If EigRatio > Me.eigenRatioMax Then
                DataScreeningResult = enDataScreenOutput.EigenRatioColl
            End If
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Computes the deviations, squared deviations and variances that later stages reuse. It then
    ''' lists low-variance columns, asks about each one, and removes the confirmed ones after a
    ''' final confirmation. All prompting is skipped for ClusterSegmentation.
    ''' </summary>
    Private Sub VarianceTest(ByVal model As enModel)
        Dim ColsDelCount As Integer
        Dim bSkipDeleteStep As Boolean = False
        Dim bAdd As Boolean = False
        Dim fconfirm As frmDataScreeningDeletePrompt
        Dim bRedoMode As Boolean = False
        Dim averages() As Double, ngoodcols As Integer, i As Integer
        Dim tempData(,) As Double = Nothing
        Dim newTitles() As String
        Dim diff As Double
        Dim bNeedsDeleting As Boolean = False
        Dim bAllDeleted As Boolean = False
        Dim bContinueAllDeleted As Boolean = False
        Dim fDataScreenOpts As frmDataScreenOptions

        ' The deviation arrays are rebuilt at the current width of _CurrData. Their layout is what
        ' CurrentColumnOf and GetCorrelations later treat as the pre-removal numbering.
        ReDim _X_Minus_XBar(_CurrData.GetUpperBound(0), _CurrData.GetUpperBound(1))
        ReDim _SqrOf_X_Minus_XBar(_CurrData.GetUpperBound(0), _CurrData.GetUpperBound(1))
        averages = GetAverages(_CurrData)
        For j As Integer = 0 To _CurrData.GetUpperBound(1)
            For i = 0 To _CurrData.GetUpperBound(0)
                diff = _CurrData(i, j) - averages(j)
                _X_Minus_XBar(i, j) = diff
                _SqrOf_X_Minus_XBar(i, j) = (diff * diff)
            Next i
        Next j
        _Variances = GetAverages(_SqrOf_X_Minus_XBar)
        fconfirm = New frmDataScreeningDeletePrompt
        bAdd = False
        ' Returns before any prompt or listing, leaving _AbortProcessing as the caller set it. The
        ' deviations and variances are already filled for the correlation stage.
        If model = enModel.ClusterSegmentation Then fconfirm.Dispose() : Exit Sub
        For i = 0 To _Variances.Length - 1
            If _Variances(i) <= Me.varianceTolerance Then
                ' bColsDeleted grows by one for each flagged column, so it stays aligned by
                ' position with the ColsDeleted.Add below.
                If IsNothing(bColsDeleted) Then
                    ReDim bColsDeleted(0)
                Else
                    ReDim Preserve bColsDeleted(bColsDeleted.Length)
                End If
                ' Prompts only while neither blanket choice has been made. Once Abort or Continue
                ' is chosen, no further prompt appears, so the two flags are never both True.
                If Not (bAllDeleted Xor bContinueAllDeleted) Then
                    With fconfirm
                        .Message = "Variance of " & ColumnTitles(i + 1) & " is only " & CStr(_Variances(i)) & " .  Delete?"
                        ' If the dialog returns DialogResult.None, the new bColsDeleted entry
                        ' keeps its default of False, meaning the column is kept.
                        If fconfirm.ShowDialog() <> Windows.Forms.DialogResult.None Then
                            Select Case .DataScreenDeleteOption
                                Case enDataScrnOptions.OutputResultAndAbort
                                    bColsDeleted(bColsDeleted.Length - 1) = False
                                Case enDataScrnOptions.DeleteAndTryAgain
                                    bColsDeleted(bColsDeleted.Length - 1) = True
                                    bAdd = True
                                ' Abort here marks this column for removal and makes the remaining
                                ' flagged columns be removed without asking.
                                Case enDataScrnOptions.Abort
                                    bColsDeleted(bColsDeleted.Length - 1) = True
                                    bAdd = True
                                    bAllDeleted = True
                                ' Continue keeps this column and makes the remaining flagged
                                ' columns be kept without asking.
                                Case enDataScrnOptions.Continue
                                    bColsDeleted(bColsDeleted.Length - 1) = False
                                    bContinueAllDeleted = True
                            End Select
                        End If
                    End With
                Else
                    If bAllDeleted Then
                        bColsDeleted(bColsDeleted.Length - 1) = True
                    ElseIf bContinueAllDeleted Then
                        bColsDeleted(bColsDeleted.Length - 1) = False
                    End If
                End If
                ' Every flagged column is listed, whatever was chosen. bColsDeleted at the same
                ' position records the choice.
                ColsDeleted.Add(i)
            End If
        Next
        fconfirm.Dispose()

        ' With nothing listed, or nothing chosen for deletion, ScreenData goes on to the correlation test.
        If ColsDeleted.Count = 0 Then
            _AbortProcessing = False
        Else
            ' bAdd is True only if at least one column was marked for removal. Otherwise screening
            ' moves on with nothing removed.
            If bAdd Then
            DataScreeningResult = enDataScreenOutput.ZeroVariance
            fDataScreenOpts = New frmDataScreenOptions

            With fDataScreenOpts
                .lblSubcaption.Visible = False
                .rd_DeleteAndTryAgain.Text = "Delete them and try again"
                .DataScreenOptionCaption = "One or more previous dialog boxes prompted the deletion of several columns of data with low variance.  Are you sure?"
                ' The second dialog opens with removal already selected, so pressing OK confirms
                ' the earlier choices.
                .rd_DeleteAndTryAgain.Checked = True
                .ShowDialog()
                bSkipDeleteStep = False
                Select Case .DataScreenOption
                Case enDataScrnOptions.DeleteAndTryAgain
                        ' The new title list starts with the leading title at index 0. Kept
                        ' columns' titles are appended after it, preserving the offset of one.
                        ReDim newTitles(0)
                        newTitles(0) = Me.ColumnTitles(0)
                        For j As Integer = 0 To _CurrData.GetUpperBound(1)
                            If ColsDeleted.Contains(j) Then
                                ' ColsDelCount steps through bColsDeleted in the same ascending
                                ' order in which ColsDeleted entries were added. For example, with
                                ' 4 columns, ColsDeleted = [1, 2] and bColsDeleted = [True,
                                ' False], columns 0, 2 and 3 are kept.
                                If bColsDeleted(ColsDelCount) Then
                                    bSkipDeleteStep = False
                                Else
                                    bSkipDeleteStep = True
                                End If
                                ColsDelCount += 1
                            Else
                                bSkipDeleteStep = True
                            End If
                            If bSkipDeleteStep Then
                                If tempData Is Nothing Then
                                    ReDim tempData(_CurrData.GetUpperBound(0), 0)
                                Else
                                    ' Each kept column widens tempData by one. This works because
                                    ' only the last dimension grows.
                                    ReDim Preserve tempData(_CurrData.GetUpperBound(0), tempData.GetUpperBound(1) + 1)
                                End If
                                For i = 0 To _CurrData.GetUpperBound(0)
                                    tempData(i, tempData.GetUpperBound(1)) = _CurrData(i, j)
                                Next
                                ReDim Preserve newTitles(newTitles.Length)
                                newTitles(newTitles.Length - 1) = Me.ColumnTitles(j + 1)
                            End If
                        Next

                        ' If every column is removed, tempData is never allocated and _CurrData
                        ' becomes Nothing.
                        _CurrData = Nothing
                        _CurrData = tempData
                        ColumnTitles = Nothing
                        ColumnTitles = newTitles
                        DataScreeningResult = enDataScreenOutput.DataFixed

                        _AbortProcessing = False

                    ' Publishes the current data, with nothing removed, and stops screening.
                    Case enDataScrnOptions.OutputResultAndAbort
                        OutData = _CurrData
                        _AbortProcessing = True

                    Case enDataScrnOptions.Abort
                        ' Nothing is removed here. The result is marked Complicated and the loop
                        ' stops.
                        DataScreeningResult = enDataScreenOutput.Complicated
                        _AbortProcessing = True

                    Case enDataScrnOptions.Continue
                        _AbortProcessing = False

                End Select
            End With
            fDataScreenOpts.Dispose()
            Else
                ' All flagged columns were kept, so screening continues unchanged.
                _AbortProcessing = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the flagged pairs and, on DeleteAndTryAgain, asks which column of each pair to drop.
    ''' It then rebuilds ColumnTitles and _CurrData without the chosen columns. Exceptions are
    ''' caught and traced, leaving _AbortProcessing as it was.
    ''' </summary>
    Private Sub CorrelationTest()
        ' question is updated before each risky step, so the trace in the Catch block names the
        ' last step reached.
        Dim question As String = "started"
        Dim correlations(,) As Double
        Dim DelColumns() As Integer = Nothing
        Dim index As Integer
        Dim currentColumn As Integer
        Dim fDataScreenOpts As frmDataScreenOptions
        Dim bAdd As Boolean
        Dim newData(,) As Double
        ' keep track of all the lovely things we deleted
        Dim names As SortedList, tempName As String
        ' for storing the columns we deleted
        Dim DelLen As Integer, C2DLen As Integer, StLen As Integer, DelColsNew() As String
        Dim p As Integer, q As Integer, r As Integer
        Dim DeleteCollinearCol As frmDeleteColumnOption
        Dim Select1 As Integer
        Dim iter1 As Integer, iter2 As Integer, iter3 As Integer
        Try
            correlations = GetCorrelations()
            question = "Got GetCorrelations"
            ' With no pair flagged, the next stage runs.
            If IsNothing(_BadCorrelation) Then
                _AbortProcessing = False
            Else
                DataScreeningResult = enDataScreenOutput.HighCorrelation
                fDataScreenOpts = New frmDataScreenOptions
                fDataScreenOpts.DataScreenOptionCaption = "Correlation Test"
                fDataScreenOpts.lblSubcaption.Text = "Columns were identified that are highly correlated.  Choose one of the options below."
                fDataScreenOpts.ShowDialog()
                question = "Got questions answered, option " & fDataScreenOpts.DataScreenOption
                Select Case fDataScreenOpts.DataScreenOption
                    Case enDataScrnOptions.DeleteAndTryAgain

                        ' start of VBDataScrnMem codeblock
                        WriteLine("DSCORRT: SELECT=>DaTA")
                        Flush()
                        names = New SortedList
                        For j As Integer = 0 To _BadCorrelation.GetUpperBound(1)
                            iter2 = _BadCorrelation(0, j)
                            iter3 = _BadCorrelation(1, j)
                            WriteLine(String.Format("DSCORRT: {0}, {1}", iter2, iter3))
                            Flush()
                            ' A pair is skipped once either of its columns has already been
                            ' chosen. For example, with pairs (0,1) and (1,2), choosing 1 skips
                            ' the second pair, while choosing 0 leads to a prompt for (1,2).
                            If Not (names.Contains(iter2) Or names.Contains(iter3)) Then
                                DeleteCollinearCol = New frmDeleteColumnOption( _
                                 iter2, _
                                 ColumnTitles(iter2 + 1), _
                                 iter3, _
                                 ColumnTitles(iter3 + 1))

                                ' The value is read as (later, earlier), the orientation
                                ' GetCorrelations wrote.
                                DeleteCollinearCol.DeleteColumnOptionCaption = "Current Correlation has value as " & correlations(iter3, iter2)
                                DeleteCollinearCol.ShowDialog()
                                Select1 = DeleteCollinearCol.SelectedColumnID
                                DeleteCollinearCol.Dispose()

                                WriteLine(String.Format("DSCORRT: {0}, {1} goes in, {2} doesn't come out", iter2, iter3, Select1))
                                Flush()
                                ' names is a SortedList keyed by the chosen column, so its keys
                                ' come back in ascending order for the rebuild below.
                                names.Add(Select1, ColumnTitles(Select1 + 1))
                                Write(String.Format("DSCORRT's hit list: {0} long: ", names.Keys.Count))
                                For Each key As Object In names.Keys
                                    Write(String.Format("{0}-[{1}] ", key, names(key)))
                                Next
                                WriteLine("")
                                Flush()
                                ' and add the column to be deleted to the list

                                If IsNothing(DelColumns) Then
                                    ' DelColumns gets at least one entry. The first flagged pair
                                    ' is always prompted, because names starts empty.
                                    ReDim DelColumns(0)
                                Else
                                    ReDim Preserve DelColumns(DelColumns.Length)
                                End If
                                question = "Adding " & Select1 & " to DelCols"
                                DelColumns(DelColumns.Length - 1) = Select1
                            End If
                        Next

                        ' we delete the columns from the column string matrix.
                        ' create a new data structure
                        question = "Deleting column titles "
                        ' Sized to ColumnTitles.Length - DelColumns.Length. For example, 5 titles
                        ' and 1 removal give an upper bound of 4 - 0 - 1 = 3, which is 4 slots.
                        ReDim DelColsNew(ColumnTitles.GetUpperBound(0) - DelColumns.GetUpperBound(0) - 1)
                        StLen = 0 : DelLen = ColumnTitles.Length
                        For iter1 = 0 To ColumnTitles.GetUpperBound(0)
                            ' is the current column in the delete list?
                            bAdd = True
                            If Not IsNothing(DelColumns) Then
                                For iter2 = 0 To DelColumns.GetUpperBound(0)
                                    question = "Not entirely sure what is going on with bAdd: " & iter1 & ", " & iter2
                                    ' Titles sit one above their data column, so index 0, the
                                    ' leading title, is never dropped here.
                                    If DelColumns(iter2) + 1 = iter1 Then bAdd = False
                                Next iter2
                            End If

                            If bAdd Then
                                question = "DS:CORR-T01000 " & iter1 & "-" & StLen
                                ' Writes only when the slot exists. Otherwise the title is skipped
                                ' and the indices are traced.
                                If DelColsNew.Length > StLen And ColumnTitles.Length > iter1 Then
                                    DelColsNew(StLen) = ColumnTitles(iter1)
                                Else
                                    WriteLine("DS:CORR-T01000 " & iter1 & "-" & StLen)
                                    Flush()
                                End If
                                StLen += 1
                            End If
                        Next iter1

                        ' copy back -- we could use a BlockCopy, but let's try not right now...
                        ColumnTitles = Nothing
                        ColumnTitles = DelColsNew

                        ' end of VBDataScrnMem codeblock

                        ' start of VBDataScrnColl codeblock
                        question = "DSCORRT: add deleted columns to ColsDelete Array"
                        If Not IsNothing(DelColumns) Then
                            For iter1 = 0 To DelColumns.GetUpperBound(0)
                                ColsDeleted.Add(DelColumns(iter1))
                            Next
                        End If

                        question = "DSCORRT: 0 bsvars done"
                        DelLen = DelColumns.Length
                        question = "DSCORRT: 1 bsvars done"
                        C2DLen = names.Keys.Count
                        question = "DSCORRT: 2 bsvars done"
                        StLen = ColsDeleted.Count
                        question = "DSCORRT: 3 bsvars done. Writing."
                        WriteLine(String.Format("-- DC {0} -- C2D {1} -- CD {2} -- ", DelLen, C2DLen, StLen))
                        Flush()

                        ' -- pass the list of columns to remove to the output array
                        question = "DSCORRT: sort ColsDeleted"
                        ' Sorting keeps ColsDeleted ascending for the caller after the new entries
                        ' are mixed in.
                        ColsDeleted.Sort()
                        question = "DSCORRT: (sorted ColsDeleted)"
                        bAdd = False
                        index = 0
                        newData = Nothing
                        ' Walks the current columns in order next to the sorted keys, using one
                        ' pointer. For example, with keys [1, 3] and columns 0 to 4, it keeps 0, 2
                        ' and 4. After key 3, index stays on the last key.
                        For currentColumn = 0 To _CurrData.GetUpperBound(1)
                            ' is j in the columns to delete list?
                            question = "DSCORRT: recreate array, j = " & currentColumn
                            If currentColumn = names.GetKeyList()(index) Then
                                question = "DSCORRT: recreate array, j = " & currentColumn & " which is ... a thing we want to do"
                                bAdd = False
                                If index <> names.Keys.Count - 1 Then index = index + 1
                            Else
                                ' j is not in the columns to delete list
                                bAdd = True
                                question = "DSCORRT: recreate array, j = " & currentColumn & " redimming"
                                ' Each kept column widens newData by one along its last dimension.
                                If newData Is Nothing Then
                                    ReDim newData(_CurrData.GetUpperBound(0), 0)
                                Else
                                    ReDim Preserve newData(_CurrData.GetUpperBound(0), newData.GetUpperBound(1) + 1)
                                End If
                            End If
                            question = "DSCORRT: recreate array, j = " & currentColumn
                            ' if we can add this column to the new list ...
                            If bAdd Then
                                For i As Integer = 0 To _CurrData.GetUpperBound(0)
                                    question = String.Format("DSCORRT: end of main work loop, j = {0}, i={1}", currentColumn, i)
                                    newData(i, newData.GetUpperBound(1)) = _CurrData(i, currentColumn)
                                Next
                            End If
                        Next currentColumn
                        question = "DSCORRT: Array recreated. Copying tempData to _CurrData"
                        ' copy newData to _CurrData
                        _CurrData = Nothing
                        _CurrData = newData

                        DataScreeningResult = enDataScreenOutput.DataFixed
                        _AbortProcessing = False

                    ' Publishes the current data, with nothing removed, and stops screening.
                    Case enDataScrnOptions.OutputResultAndAbort
                        WriteLine("DSCORRT: SELECT=>ORaA")
                        Flush()
                        OutData = _CurrData
                        _AbortProcessing = True

                    Case enDataScrnOptions.Abort
                        WriteLine("DSCORRT: SELECT=>A")
                        Flush()
                        ' Nothing is removed here. The result is marked Complicated and the loop
                        ' stops.
                        DataScreeningResult = enDataScreenOutput.Complicated
                        _AbortProcessing = True

                    Case enDataScrnOptions.Continue
                        WriteLine("DSCORRT: SELECT=>C")
                        Flush()
                        _AbortProcessing = False
                End Select ' delete collinearity options
                fDataScreenOpts.Dispose()
            End If ' bad correlations found
        Catch ex As Exception
            ' The trace records the last step from question, then the exception details.
            WriteLine("DSCORRT: Excpetion thrown at " & question)
            WriteLine("Exception: " & ex.ToString())
            WriteLine(ex.StackTrace)
            WriteLine("Target site: " & ex.TargetSite.Name)
            Flush()
        End Try
    End Sub

    ''' <summary>
    ''' Repeats the determinant and eigenvalue check, removing the first column of _CurrData on each
    ''' failing pass until the check passes or no columns remain. It rebuilds the titles, reports
    ''' what was removed, and ends screening.
    ''' </summary>
    Private Sub CollinearityTest()
        ' stop looping when the determinant and eigenvalue rations are low.
        Dim bContinue As Boolean = True
        Dim DelCols As Integer
        Dim NewColNames() As String
        Dim tempData(,) As Double

        ' pass a string
        Dim DelColNames As New System.Text.StringBuilder

        ' set up array with an empty string to start with.
        ReDim NewColNames(0) : NewColNames(0) = ""

        ' loop for testing which columns to get rid of.
        ' the number of columns we detect to collide 
        ' tells us how many columns to remove from the data.
        '        Please Note that this should really only 
        '        happen on a fairly well constructed question.
        Do While bContinue
            ' first we check to see if there is a problem with 
            ' the determinant and eigenvalue ratio
            
            bContinue = CheckDetAndEigenRation(_CurrData)

            ' Each failing pass removes the current first column. That is originally column
            ' DelCols - 1, whose title is at ColumnTitles(DelCols).
            If bContinue Then
                ' if we have a small determinant and eigenvalue ration
                ' add one to the number of columns we wish to delete
                DelCols = DelCols + 1
                ' add the name of the column we wish to delete
                DelColNames.Append("[" & ColumnTitles(DelCols) & "] ")
                ' add the column to the delete list.
                ColsDeleted.Add(DelCols - 1)
                ColsDeleted.Sort()
                ' remove the column from the X matrix
                ReDim tempData(_CurrData.GetUpperBound(0), _CurrData.GetUpperBound(1) - 1)
                Dim j As Integer, i As Integer
                ' Copies columns 1 onward into positions 0 onward, which drops column 0. When one
                ' column is left, tempData gets an upper bound of -1 and so has zero columns.
                For j = 1 To _CurrData.GetUpperBound(1)
                    For i = 0 To _CurrData.GetUpperBound(0)
                        tempData(i, j - 1) = _CurrData(i, j)
                    Next
                Next
                ' check to see if we've deleted everything.
                _CurrData = Nothing
                _CurrData = tempData
                DataScreeningResult = enDataScreenOutput.SingleColumnColl
                ' With no elements left, the loop stops and the result becomes Complicated.
                If _CurrData.Length <= 0 Then
                    bContinue = False
                    DataScreeningResult = enDataScreenOutput.Complicated
                End If
            Else
                bContinue = False
            End If
        Loop

        ' Keeps the titles after the removed ones. For example, with DelCols = 2, titles from
        ' index 3 onward follow an empty leading entry that replaces ColumnTitles(0).
        For i As Integer = DelCols + 1 To ColumnTitles.Length - 1
            ReDim Preserve NewColNames(NewColNames.Length)
            NewColNames(NewColNames.GetUpperBound(0)) = ColumnTitles(i)
        Next

        ' copy back!
        ColumnTitles = Nothing
        ColumnTitles = NewColNames

        If DelColNames.Length > 0 Then
            ' Lists the bracketed titles of every removed column in one message box.
            MsgBox(DelColNames.ToString() & " columns has been removed!")
        End If

        ' Always ends the screening loop, whether or not anything was removed.
        _AbortProcessing = True
    End Sub
#End Region

End Class
