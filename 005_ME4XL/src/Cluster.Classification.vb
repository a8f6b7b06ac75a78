' Runs a cluster classification inside Excel. RunClassify asks the user for three ranges:
' classification weights (cluster centres), classification coefficients and the data to classify.
' Each range is cleaned with MissingValues, and the data to classify is also screened with
' DataScreening. ComputeClassify then projects each observation through the coefficients and
' assigns it to the nearest weights row. RunClassify writes the data and the predicted cluster
' numbers to a new workbook. The dialog must be accepted before any range is requested, and any
' failed check ends the run without output.
Imports System
Imports System.Math
Imports System.Data.SqlClient
Imports System.Windows.Forms

Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Partial Public Class Cluster


    '********************************************************************************
    'Compute Classification Functions
    '********************************************************************************

    Private Sub RemoveSheets(ByRef wb As Excel.Workbook)
        Dim s As Integer 'sheet index
        For s = 0 To wb.Worksheets.Count
        Next s
    End Sub


    ''' <summary>
    ''' Collects and checks the three input ranges in a fixed order: weights, coefficients, then the
    ''' data to classify. It screens the data, checks that the matrix sizes agree, classifies the
    ''' rows and writes a "Classified Data" sheet. Any cancelled dialog, rejected range, failed
    ''' imputation or size mismatch makes it exit early and write nothing.
    ''' </summary>
    Public Sub RunClassify(ByRef applicationObject As Object)
        Trace.WriteLine("-------------> Start Cluster Classify=" & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        'total, conjoint, and positioning map input data 
        Dim discriminationData As New MissingValues
        Dim totalsData As New MissingValues 'matrix
        Dim cprojData As New MissingValues 'matrix
        Dim dataDS As New DataScreening

        Dim defaultRange As Object

        Dim frmC As New frmClassify

        'input data - orthogonal, conjoint, and total utilities 
        Dim seg1 As Microsoft.Office.Interop.Excel.Range
        Dim seg2 As Microsoft.Office.Interop.Excel.Range 'total section
        Dim seg3 As Microsoft.Office.Interop.Excel.Range

        Dim resWb1 As Object

        'stuff 
        Dim default1 As Integer
        ' The help file path is passed to every InputBox as its help file.
        Dim ehlpPath As String = InstallInfo.GetPath(False) & "MExl.chm"

        'dim's for computations 
        Dim j As Integer, k As Integer
        Dim num As Integer
        Dim m As Integer
        Dim ng As Integer
        Dim nrows As Integer

        Dim clusterMember() As Integer

        default1 = 0

        ' The active workbook is used only to read and store the default ranges; the results go to
        ' a new workbook.
        Dim wb As Object = applicationObject.ActiveWorkbook
        If ValidWB(wb) = False Then
            Exit Sub
        End If

        ' The dialog's checkboxes, cbRespondents and cbSaveChoices, are read later, so the dialog
        ' has to be accepted before anything else happens.
        If frmC.ShowDialog() <> DialogResult.OK Then Exit Sub

        'get default total range
        defaultRange = GetDefaultTotalsRange(wb)
        ' Type 8 makes Excel's InputBox return a cell reference; any result that IsReference
        ' rejects ends the run.
        seg2 = applicationObject.InputBox("Please select Classification Weights." & vbCr & vbCr _
                                       & "The first column should contain respondent names or IDs." & vbCr & vbCr _
                                       & "The first row should contain segmentation variable names.", _
                                       , defaultRange, , , ehlpPath, default1, 8)
        If Not IsReference(seg2) Then
            MsgBox("Not a valid range.  Aborting.", MsgBoxStyle.OkOnly, Title:="Marketing Engineering for Excel Error")
            Exit Sub
        End If

        If Not totalsData.ImputeMissingValues(wb, seg2, MissingValues.enLabelsAvailability.ColRow, MissingValues.enModel.ClusterSegmentation) Then
            Exit Sub
        End If

        'get default conjoint range
        defaultRange = GetDefaultCProjRange(wb)
        seg1 = applicationObject.InputBox("Please select Classification Coefficients." & vbCr & vbCr _
                                       & "The first column should contain respondent names or IDs." & vbCr & vbCr _
                                       & "The first row should contain segmentation variable names.", _
                                       , defaultRange, , , ehlpPath, default1, 8)
        If Not IsReference(seg1) Then
            MsgBox("Not a valid range.  Aborting.", MsgBoxStyle.OkOnly, Title:="Marketing Engineering for Excel Error")
            Exit Sub
        End If

        If Not cprojData.ImputeMissingValues(wb, seg1, MissingValues.enLabelsAvailability.ColRow, MissingValues.enModel.ClusterSegmentation) Then
            Exit Sub
        End If

        '***************** BEGIN CLASSIFICATION OF PRODUCT POSITIONS *****************     
        GetClassificationWB(applicationObject)

        ' The variable-based prompt gets no default range, and the respondent-based prompt passes
        ' none at all.
        defaultRange = Nothing
        If frmC.cbRespondents.Checked = True Then  'ws is a respondent-based worksheet.
            seg3 = applicationObject.InputBox("Please select Discriminant Data." & vbCr & vbCr _
                                   & "The first column should contain respondent names or IDs." & vbCr & vbCr _
                                   & "The first row should contain segmentation variable names.", _
                                   , , , , ehlpPath, default1, 8)
        Else    'frmC.cbRespondents.Checked = False - matrix is variable-based
            seg3 = applicationObject.InputBox("Please select Discriminant Data." & vbCr & vbCr _
                                   & "The first column should contain numerical data." & vbCr & vbCr _
                                   & "The first row should contain segmentation variable names.", _
                                   , defaultRange, , , ehlpPath, default1, 8)
        End If
        If Not IsReference(seg3) Then
            MsgBox("Not a valid range.  Aborting.", MsgBoxStyle.OkOnly, Title:="Marketing Engineering for Excel Error")
            Exit Sub
        End If

        ' The label layout given to imputation follows the same checkbox as the prompt: ColRow for
        ' respondent-based data and ColOnly for variable-based data.
        If frmC.cbRespondents.Checked = True Then  'ws is a respondent-based worksheet.
            If Not discriminationData.ImputeMissingValues(wb, seg3, MissingValues.enLabelsAvailability.ColRow, MissingValues.enModel.ClusterSegmentation) Then
                Exit Sub
            End If
        Else    'frmC.cbRespondents.Checked = False - matrix is variable-based
            If Not discriminationData.ImputeMissingValues(wb, seg3, MissingValues.enLabelsAvailability.ColOnly, MissingValues.enModel.ClusterSegmentation) Then
                Exit Sub
            End If
        End If

        'Save choices
        If frmC.cbSaveChoices.Checked = True Then
            ' The three chosen ranges are stored only when the user ticks Save Choices, and only
            ' after all three have passed imputation.
            SetDefaultCProjRange(wb, seg1)
            SetDefaultTotalsRange(wb, seg2)
            SetDefaultDiscriminationRange(wb, seg3)
        End If

        'Screen Data
        dataDS.SetInputData(discriminationData.OutData, discriminationData.RowTitles, discriminationData.ColumnTitles)
        ' Screening runs on the imputed data to classify, using a correlation tolerance of 0.2 and
        ' a variance tolerance of 0.001; the rest of the method works on dataDS.OutData.
        dataDS.correlationTolerance = 0.2
        dataDS.varianceTolerance = 0.001
        dataDS.ScreenData(DataScreening.enModel.ClusterSegmentation)

        ' m &ng are the dimensions of the totals & conjoint projection matrix      
        ng = totalsData.OutData.GetUpperBound(0)
        nrows = totalsData.OutData.GetUpperBound(1)

        num = cprojData.OutData.GetUpperBound(0)
        m = dataDS.OutData.GetUpperBound(0)

        ' clusterMember gets upper bound m, one slot per screened row.
        ReDim clusterMember(m)

        ' Stops if screening changed the length of the first dimension compared with the imputed
        ' data.
        If dataDS.OutData.GetLongLength(0) <> discriminationData.OutData.GetLongLength(0) Then
            MsgBox("Incorrect number of columns.  Please check data and run again.")
            Exit Sub
        End If

        ' The weights and the coefficients must have the same number of column titles, and the
        ' coefficient rows must match the screened data's column titles.
        If totalsData.ColumnTitles.Length <> cprojData.ColumnTitles.Length Then
            MsgBox("Incorrect number of columns in Weights and Coefficients matrices.  Please check data and run again.")
            Exit Sub

        End If
        If cprojData.RowTitles.Length <> dataDS.ColumnTitles.Length Then
            MsgBox("Incorrect number of parameters in classification data and data to be classified. Please check data and run again.")
            Exit Sub

        End If

        ComputeClassify(dataDS.OutData, totalsData.OutData, cprojData.OutData, ng, nrows, num, m, clusterMember)


        ' wb now points to a new workbook, so nothing is written into the source workbook.
        wb = applicationObject.Workbooks.Add()

        resWb1 = wb.Sheets.Add
        resWb1.Name = "Classified Data"


        resWb1.Range("A:A").ColumnWidth = 2
        resWb1.Range("B:B").ColumnWidth = 20.71

        ' The grid starts at row 2, column 2; the headers go in row 4 and the data starts at row
        ' 5.
        FormatGrid(resWb1, 2, 2, m + 1, num + 2, "Classified Data", _
        "Predicted segment memberships of all observations, as determined by discriminant analysis (classification).", _
        0, "Discriminant variables and predicted cluster", "Respondents")

        ' Titles are read from index k + 1, so index 0 of ColumnTitles and RowTitles is never
        ' written.
        For k = 0 To num
            resWb1.Cells(4, 3 + k).Value = dataDS.ColumnTitles(k + 1)
            resWb1.Columns(k + 3).ColumnWidth = colorIndexGreen
        Next
        resWb1.Columns(num + 4).ColumnWidth = colorIndexGreen

        ' Each row j puts its row title in column B, its values from column C onward and its
        ' cluster number in column num + 4.
        For j = 0 To m

            resWb1.Cells(4, num + 4).Value = "Predicted Cluster"
            resWb1.Cells(5 + j, 2).Value = dataDS.RowTitles(j + 1) 'for product name

            For k = 0 To num
                resWb1.Cells(5 + j, 3 + k).Value = dataDS.OutData(j, k)
            Next k

            ' clusterMember already holds 1-based cluster numbers, so the value is written as it
            ' is.
            resWb1.Cells(5 + j, num + 4).value = clusterMember(j)
            resWb1.Cells(5 + j, num + 4).Interior.ColorIndex = colorIndexPaleYellow


        Next j

    End Sub


    ''' <summary>
    ''' For each observation row j, it computes clustTot(i) = sum over k of cproj(k, i) * data(j,
    ''' k), then picks the weights row x with the smallest squared distance to clustTot. The result
    ''' x + 1 goes into clustMember(j). For example, with clustTot = (1, 2) and weights rows (0, 0)
    ''' and (1, 3), the distances are 5 and 1, so the result is 2. All bounds are inclusive upper
    ''' indexes.
    ''' </summary>
    Private Sub ComputeClassify(ByRef data(,) As Double, _
                                 ByRef total(,) As Double, _
                                 ByRef cproj(,) As Double, _
                                 ByVal ng As Integer, _
                                 ByVal num As Integer, _
                                 ByVal m As Integer, _
                                 ByVal nrows As Integer, _
                                 ByRef clustMember() As Integer)

        '*************************************************************************************
        ' Assignment of Positioning Objects to Cluster
        ' m = # of total utilities ; ng = number of attributes ;   nrows = # of products
        ' total is assumed to be indexed from 0 to ng
        ' data is assumed to be indexed from 0 to m
        ' cproj is assumed to be indexed from 0 to m, 0 to num
        '*************************************************************************************
        Dim temp As Double
        Dim mindist As Double
        ' clustTot has one slot per column index 0 to num and is reused for every observation.
        Dim clustTot(num) As Double
        Dim i As Integer, j As Integer, k As Integer, x As Integer
        ' step_ records how far the loop got, so the catch handler can report the failing stage in
        ' the trace.
        Dim step_ As Integer = 0
        Const ecode As String = "00100"

        Trace.WriteLine(String.Format("    CLUCC " & ecode & ":" _
                            & "  {0} rows, ng={1}, m={2}, num={3}, data={4}x{5}", _
                            nrows, ng, m, num, data.GetUpperBound(0), data.GetUpperBound(1)))
        Trace.Flush()

        Try


            step_ = 1
            '-------------------------------------------------
            ' for each observation in the data set
            For j = 0 To nrows
                '-------------------------------------------------
                step_ = 2
                'compute total utilities for ith observation
                For i = 0 To num
                    ' for each cluster
                    clustTot(i) = 0.0
                    step_ = 3
                Next
                'b*f
                step_ = 4
                ' The coefficient matrix is read as (k, i) while the data is read as (j, k); the
                ' data's columns line up with the coefficient rows.
                For i = 0 To num
                    For k = 0 To m
                        clustTot(i) = clustTot(i) + cproj(k, i) * data(j, k)
                        step_ = 5
                    Next k
                Next i

                ' assign the product to a cluster
                '---------------------------------------------------------
                step_ = 6
                ' Starting at MaxValue means the first cluster with a finite distance always sets
                ' the assignment. If every distance is NaN, clustMember(j) keeps its earlier
                ' value.
                mindist = System.Double.MaxValue
                ' for each cluster
                For x = 0 To ng
                    '--------compute squared distance between the product and the clus center---------------------
                    temp = 0.0
                    For i = 0 To num
                        temp += (clustTot(i) - total(x, i)) ^ 2
                        step_ = 7
                    Next
                    '-------Make the cluster with the smallest distance the assigned cluster for the product-----
                    step_ = 8
                    ' Because the comparison is strict, a tie goes to the lower-numbered cluster;
                    ' distances 1 and 1 give cluster 1.
                    If (temp < mindist) Then
                        mindist = temp
                        clustMember(j) = x + 1
                        step_ = 8
                    End If
                Next
            Next 'for each observation in the data set
        Catch ex As Exception
            ' The exception is only logged, so the caller gets back normally with any rows not yet
            ' reached left at their previous values.
            Trace.WriteLine("    CLUCC 99999 - " & step_ & " - " & ex.Message)
            Trace.WriteLine(ex.StackTrace)
            Trace.Flush()
        End Try

    End Sub
End Class
