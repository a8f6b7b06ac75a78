Option Strict Off
Option Explicit On

Imports Excel = Microsoft.Office.Interop.Excel
Imports ME4XL.Utils

Partial Public Class Cluster

    ''' <summary>
    ''' Run Segmentation: options dialog, data ranges, missing values and screening, the optional
    ''' factor step, then CLUST, whose list and diagnostics files are parsed into a new results
    ''' workbook (sizes, means, memberships, classification tables and, for Ward's, the dendrogram).
    ''' </summary>
    Public Sub RunAnalysis(ByRef applicationObject As Object, ByVal bDemo As Boolean)
        ' The Trace lines at the start and end bracket a whole run, so a run that ends early shows
        ' a start marker with no matching end marker.
        Trace.WriteLine("-------------> Start Cluster Analysis=" & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        ' segData and discData impute missing values, and dataDS and discDS screen what they
        ' produce. Only the screened OutData and its 1-based titles are written to the CLUST files
        ' and put back on the Data sheet.
        Dim segData As New MissingValues
        Dim discData As New MissingValues
        Dim dataDS As New DataScreening
        Dim discDS As New DataScreening
        Dim frmSetup As New frmClustAnalysis
        Dim rngData As Object = Nothing
        Dim rngDisc As Object = Nothing
        Dim ehlpPath As String = InstallInfo.GetPath(False) & "MExl.chm"
        Dim lblAvail As MissingValues.enLabelsAvailability
        Dim segFile As String = "", discFile As String = ""
        ' nFactor stays 0 unless the factor step runs. A nonzero value makes CLUST cluster on the
        ' scores file and adds the factordia sheet and the loadings table.
        Dim nObs, nVars, nDiscVars, numClust, nFactor As Integer
        Dim loadings(,) As Double = Nothing

        Dim wb As Object = applicationObject.ActiveWorkbook
        ' An invalid active workbook ends the run before any dialog is shown.
        If ValidWB(wb) = False Then
            Exit Sub
        End If

        frmSetup.InitAppObj(applicationObject, wb, Me)
        frmSetup.setForExecution()
        ' Stored choices of an earlier run, if any.
        numClust = GetDefaultNumClust(wb)
        ' A stored cluster count is used only when it falls inside the spin control's range;
        ' otherwise the form keeps its own value.
        If numClust >= frmSetup.numClusters.Minimum And numClust <= frmSetup.numClusters.Maximum Then frmSetup.numClusters.Value = numClust
        ' These string tests must match the strings the Set calls below store, or a saved choice
        ' is not restored.
        frmSetup.radioTypeKMeans.Checked = (GetDefaultClusterType(wb) = "kmeans")
        frmSetup.radioStandardize.Checked = (GetDefaultDataTransformation(wb) = "standardize")
        frmSetup.radioFactor.Checked = (GetDefaultDataTransformation(wb) = "factor")
        frmSetup.radioHighlightLoHi.Checked = (GetDefaultHighlighting(wb) = "lohi")
        frmSetup.radioHighlightStats.Checked = (GetDefaultHighlighting(wb) = "stats")
        frmSetup.checkDiscriminant.Checked = GetDefaultUseDiscrimination(wb)

        ' "< Previous" in the factor dialog comes back here to the options dialog.
        Do
            ' Any result other than OK ends the run. The loop runs again only when the factor
            ' dialog returns Retry.
            If frmSetup.ShowDialog() <> DialogResult.OK Then Exit Sub

            If frmSetup.checkIDPresent.Checked Then
                lblAvail = MissingValues.enLabelsAvailability.LabelsAvailable
            Else
                lblAvail = MissingValues.enLabelsAvailability.RowsLabelsNotAvailable
            End If

            ' On a second pass after Retry, the range already chosen and screened is kept, so the
            ' user is not asked again and segFile is not rewritten.
            If rngData Is Nothing Then
                ' Type 8 makes Excel's InputBox return a Range. Cancel returns False, which
                ' IsReference rejects.
                rngData = applicationObject.InputBox("Please select Segmentation Data." & vbCr & vbCr _
                                               & "The first row should contain segmentation variable names.", _
                                               , GetDefaultSegmentationRange(wb), , , ehlpPath, 0, 8)
                If Not IsReference(rngData) Then
                    MsgBox("Not a valid range.  Aborting.", MsgBoxStyle.OkOnly, Title:="Marketing Engineering for Excel Error")
                    Exit Sub
                End If
                If Not segData.ImputeMissingValues(wb, rngData, lblAvail, MissingValues.enModel.ClusterSegmentation) Then
                    Exit Sub
                End If
                dataDS.SetInputData(segData.OutData, segData.RowTitles, segData.ColumnTitles)
                ' The discrimination data below is screened with the same two tolerances.
                dataDS.correlationTolerance = 0.2
                dataDS.varianceTolerance = 0.001
                dataDS.ScreenData(DataScreening.enModel.ClusterSegmentation)
                ' The counts come from the screened data, so they match the file CLUST reads. For
                ' example, OutData(99, 4) gives nObs = 100 and nVars = 5.
                nObs = dataDS.OutData.GetUpperBound(0) + 1
                nVars = dataDS.OutData.GetUpperBound(1) + 1
                ' GetTempFileName creates an empty file, and WriteClustData overwrites it.
                segFile = System.IO.Path.GetTempFileName
                WriteClustData(segFile, DefaultSegmentationRange, dataDS)
            End If

            ' Discriminant data is requested only when the box is checked and no range was picked
            ' on an earlier pass. CheckInitialData then checks it against rngData.
            If frmSetup.checkDiscriminant.Checked And rngDisc Is Nothing Then
                rngDisc = applicationObject.InputBox("Please select Discriminant Data." & vbCr & vbCr _
                                               & "The first row should contain discriminant variable names.", _
                                               , GetDefaultDiscriminationRange(wb), , , ehlpPath, 0, 8)
                If Not IsReference(rngDisc) Then
                    MsgBox("Not a valid range.  Aborting.", MsgBoxStyle.OkOnly, Title:="Marketing Engineering for Excel Error")
                    Exit Sub
                End If
                If Not CheckInitialData(rngData, rngDisc, frmSetup) Then Exit Sub
                If Not discData.ImputeMissingValues(wb, rngDisc, lblAvail, MissingValues.enModel.ClusterSegmentation) Then
                    Exit Sub
                End If
                discDS.SetInputData(discData.OutData, discData.RowTitles, discData.ColumnTitles)
                discDS.correlationTolerance = 0.2
                discDS.varianceTolerance = 0.001
                discDS.ScreenData(DataScreening.enModel.ClusterDiscrimination)
                ' nObs is not recomputed here, so the discrimination data is used as if it had the
                ' same rows as the segmentation data; FindVariance later uses nObs for discDS too.
                nDiscVars = discDS.OutData.GetUpperBound(1) + 1
                discFile = System.IO.Path.GetTempFileName
                WriteClustData(discFile, DefaultDiscriminationRange, discDS)
            End If

            ' Reset on each pass, so a factor step that was dropped on Retry leaves no count
            ' behind.
            nFactor = 0
            If frmSetup.radioFactor.Checked Then
                ' Retry shows the options dialog again with both ranges kept; Cancel or a FACTOR
                ' failure ends the run.
                Dim result As DialogResult = RunFactor(segFile, nObs, nVars, nFactor, loadings)
                If result = DialogResult.Retry Then Continue Do
                If result <> DialogResult.OK Then Exit Sub
            End If
            Exit Do
        Loop

        ' Read only after the loop, so it reflects the last OK of the options dialog.
        numClust = frmSetup.numClusters.Value
        ' The demo is limited as FortranErrorDat's code 12 tells.
        If bDemo And (nObs > 200 Or numClust > 9) Then
            ' In demo mode, more than 200 observations or more than 9 clusters ends the run with
            ' message 12.
            MsgBox(FortranErrorDat.ToString(12), MsgBoxStyle.Exclamation, "Marketing Engineering for Excel Error")
            Exit Sub
        End If

        ' These stored defaults are what the Get calls at the start of the next run on this
        ' workbook read back.
        If frmSetup.checkSaveRanges.Checked Then
            SetDefaultSegmentationRange(wb, rngData)
            If frmSetup.checkDiscriminant.Checked Then SetDefaultDiscriminationRange(wb, rngDisc)
            SetDefaultNumClust(wb, numClust)
            SetDefaultClusterType(wb, IIf(frmSetup.radioTypeKMeans.Checked, "kmeans", "wards"))
            SetDefaultDataTransformation(wb, IIf(frmSetup.radioStandardize.Checked, "standardize", IIf(frmSetup.radioFactor.Checked, "factor", "none")))
            SetDefaultHighlighting(wb, IIf(frmSetup.radioHighlightLoHi.Checked, "lohi", IIf(frmSetup.radioHighlightStats.Checked, "stats", "none")))
            SetDefaultIDPresent(wb, frmSetup.checkIDPresent.Checked)
            SetDefaultUseDiscrimination(wb, frmSetup.checkDiscriminant.Checked)
        End If

        ' Three empty temporary files that CLUST writes: the list output, the diagnostics and the
        ' log.
        Dim listFile As String = System.IO.Path.GetTempFileName
        Dim diaFile As String = System.IO.Path.GetTempFileName
        Dim logFile As String = System.IO.Path.GetTempFileName
        Dim ret, errLevel As Long
        Dim bKMeans As Boolean = frmSetup.radioTypeKMeans.Checked
        Dim bDisc As Boolean = frmSetup.checkDiscriminant.Checked

        applicationObject.StatusBar = "Running segmentation. Please wait.... "
        Trace.WriteLine("    Calling CLUST " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        ' Options are passed as 0/1 Longs. discFile is still "" when discrimination is off, and
        ' segFile & ".scores" is the file RunFactor's second FACTOR call wrote.
        CLUST(ret, errLevel, segFile, discFile, listFile, diaFile, CLng(nObs), CLng(nVars), CLng(numClust), _
              CLng(IIf(frmSetup.radioStandardize.Checked, 1, 0)), CLng(IIf(bKMeans, 1, 0)), CLng(IIf(bDisc, 1, 0)), _
              CLng(IIf(frmSetup.checkIDPresent.Checked, 1, 0)), CLng(frmSetup.numSignificance.Value), CLng(nFactor), _
              segFile & ".scores", ClassId, logFile)
        ' A nonzero return is turned into a message through FortranErrorDat, and the status bar is
        ' cleared because the run ends here.
        If ret <> 0 Then
            applicationObject.StatusBar = ""
            MsgBox(FortranErrorDat.ToString(CInt(ret)), MsgBoxStyle.Exclamation, "Marketing Engineering for Excel Error")
            Exit Sub
        End If

        ' Results workbook. GetClusterDataFromDia keeps the length of split lines in "segmentlines"
        ' on the sheet "setup".
        applicationObject.ScreenUpdating = False
        ' Excel activates a newly added workbook, so ActiveWorkbook is resWb from here on. Each
        ' Worksheets.Add inserts before the active sheet, so sheets added later sit further left.
        Dim resWb As Object = applicationObject.Workbooks.Add()
        Dim setupWks As Object = resWb.Worksheets.Add()
        setupWks.Name = "setup"
        setupWks.Cells(2, 1).Value = "Segment lines"
        setupWks.Cells(2, 2).Value = 0
        ' The named cell starts at 0 and the sheet is hidden, so it holds state without showing in
        ' the results.
        setupWks.Cells(2, 2).Name = "segmentlines"
        setupWks.Visible = Excel.XlSheetVisibility.xlSheetHidden

        If nFactor > 0 Then
            ' GetFactorDataFromDia writes its factordia sheet into the active workbook, which is
            ' now resWb.
            GetFactorDataFromDia(applicationObject, segFile & ".factordia")
        End If

        ' Declared with upper bound numClust, so each array has numClust + 1 slots.
        ' GetClusterDataFromList fills slots 0 to numClust - 1, and it fills the dendrogram arrays
        ' only for Ward's.
        Dim clustIndex(numClust) As Integer, clustUnit(numClust) As Integer
        Dim clustDist(numClust) As Double
        Dim clustMembership(numClust) As String
        Dim membership() As Integer = Nothing, memberCount() As Integer = Nothing
        GetClusterDataFromList(applicationObject, listFile, numClust, clustIndex, clustUnit, clustDist, clustMembership, Not bKMeans)
        ' Turns the membership lines into a cluster number per observation and a size per cluster.
        ' membership is read from index 1 below and memberCount from index 0.
        TransformMembership(clustMembership, numClust, nObs, membership, memberCount)

        Dim CumFactorAnalysis As Array = Nothing, ClusterProportion As Array = Nothing
        Dim FactorScoreMatrix(15) As Array, FactorLoadingMatrix(15) As Array
        Dim ClusterVariableMeans(numClust) As Array, ClusterDiagnostics(numClust) As Array, MeanTable(numClust) As Array
        Dim DiscriFuncsAvail As Boolean
        ' MeanTable holds one entry per cluster plus the overall means at index numClust, as
        ' WriteMeansTable expects.
        GetClusterDataFromDia(nObs, numClust, nVars, nDiscVars, applicationObject, diaFile, CumFactorAnalysis, _
                              FactorScoreMatrix, FactorLoadingMatrix, ClusterVariableMeans, ClusterDiagnostics, _
                              MeanTable, ClusterProportion, DiscriFuncsAvail)

        Dim dataWks As Object = resWb.Worksheets.Add()
        dataWks.Name = "Data"
        dataWks.Range("A:A").ColumnWidth = 2
        dataWks.Range("B:B").ColumnWidth = 20.71
        RecreateData(dataDS, dataWks, 2, enClustData.Segmentation)
        If bDisc Then RecreateData(discDS, dataWks, nVars + 4, enClustData.Discrimination)

        Dim wks As Object = resWb.Worksheets.Add()
        wks.Name = "Segmentation Results"
        wks.Range("A:A").ColumnWidth = 2
        wks.Range("B:B").ColumnWidth = 20.71
        ' row is the next free sheet row. Each section moves it past its own height plus a gap;
        ' the sizes grid uses row + 2 to row + 4, so row + 7 leaves two blank rows.
        Dim row As Integer = 2
        Dim i, j As Integer

        ' Sizes and proportions
        FormatGrid(wks, row, 2, 2, numClust, "Cluster Sizes", "Number and proportion of observations in each cluster.", 0, "", "Clusters")
        For j = 0 To numClust - 1
            wks.Cells(row + 2, 3 + j).Value = "Cluster " & (j + 1)
            wks.Cells(row + 3, 3 + j).Value = memberCount(j)
            wks.Cells(row + 4, 3 + j).Value = ClusterProportion(j)
        Next
        wks.Cells(row + 3, 2).Value = "Size"
        wks.Cells(row + 4, 2).Value = "Proportion"
        row = row + 7

        ' Means of the segmentation (and discrimination) variables
        Dim variance(nVars) As Double
        ' variance has nVars + 1 slots, and FindVariance gets the last indices nVars - 1 and nObs
        ' - 1, not the counts.
        FindVariance(variance, dataDS, nVars - 1, nObs - 1)
        ' MeanTable keeps segmentation means first and discrimination means after them, so first
        ' is 0 here and nVars for the discrimination table.
        row = WriteMeansTable(wks, row, "Segmentation Variables", "Means of each segmentation variable in each cluster.", _
                              dataDS.ColumnTitles, 0, nVars, numClust, MeanTable, memberCount, variance, frmSetup)
        If bDisc Then
            Dim discVariance(nDiscVars) As Double
            FindVariance(discVariance, discDS, nDiscVars - 1, nObs - 1)
            row = WriteMeansTable(wks, row, "Discrimination Variables", "Means of each discrimination variable in each cluster.", _
                                  discDS.ColumnTitles, nVars, nDiscVars, numClust, MeanTable, memberCount, discVariance, frmSetup)
        End If

        If nFactor > 0 Then
            ' loadings is filled only by RunFactor, which is why this block depends on nFactor >
            ' 0.
            FormatGrid(wks, row, 2, nVars, nFactor, "Factor Loadings", "Correlations of the variables with the factors the segmentation used.", 0, "Variables", "Factors")
            For j = 0 To nFactor - 1
                wks.Cells(row + 2, 3 + j).Value = "Factor " & (j + 1)
            Next
            For i = 0 To nVars - 1
                wks.Cells(row + 3 + i, 2).Value = dataDS.ColumnTitles(i + 1)
                For j = 0 To nFactor - 1
                    wks.Cells(row + 3 + i, 3 + j).Value = loadings(i, j)
                Next
            Next
            ' The header is at row + 2 and the nVars rows start at row + 3, so row + nVars + 5
            ' leaves two blank rows.
            row = row + nVars + 5
        End If

        ' Memberships
        FormatGrid(wks, row, 2, nObs, 1, "Cluster Members", "Cluster to which each observation belongs.", 0, "Observations", "Cluster")
        wks.Cells(row + 2, 3).Value = "Cluster"
        For i = 0 To nObs - 1
            wks.Cells(row + 3 + i, 2).Value = dataDS.RowTitles(i + 1)
            ' membership is 1-based like RowTitles, so observation i reads index i + 1.
            wks.Cells(row + 3 + i, 3).Value = membership(i + 1)
            wks.Cells(row + 3 + i, 3).Interior.ColorIndex = colorIndexPaleYellow
        Next
        row = row + nObs + 5

        ' Classification functions for Run Classification
        If bDisc Then
            Dim ng, num, m As Integer
            Dim total(,) As Double = Nothing, cproj(,) As Double = Nothing
            ' The list file is read again for the classification tables. If its "$$$$$" marker is
            ' not found, ng keeps its 0 and no sheet is written.
            GetClassifyDataFromList(applicationObject, listFile, ng, num, m, total, cproj)
            If ng > 0 Then
                ' row becomes CreateClassifySheet's offset, and True makes it store the totals and
                ' coefficients ranges as defaults in resWb.
                CreateClassifySheet(applicationObject, resWb, wks, ng, num, m, total, cproj, discDS.ColumnTitles, row, True)
            End If
        End If

        If Not bKMeans Then
            ' Only Ward's runs read the index, unit and distance lines the dendrogram needs.
            DrawDendogram(applicationObject, resWb, wks, numClust, clustIndex, clustUnit, clustDist)
        End If

        ' Screen updating is turned back on only after everything is written, with the results
        ' sheet showing.
        wks.Activate()
        applicationObject.ScreenUpdating = True
        applicationObject.StatusBar = ""
        Trace.WriteLine("-------------> End Cluster Analysis=" & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
    End Sub

    ''' <summary>
    ''' The data file CLUST and FACTOR read: a title line, "rows cols", one line of values per row,
    ''' one variable name per line, one row label per line.
    ''' </summary>
    Private Sub WriteClustData(ByVal fileName As String, ByVal title As String, ByRef ds As DataScreening)
        Dim ofile As System.IO.StreamWriter = System.IO.File.CreateText(fileName)
        Dim i, j As Integer
        ofile.WriteLine(title)
        ' The second line gives rows then columns, e.g. "100 5".
        ofile.WriteLine(CStr(ds.OutData.GetUpperBound(0) + 1) & " " & CStr(ds.OutData.GetUpperBound(1) + 1))
        For i = 0 To ds.OutData.GetUpperBound(0)
            For j = 0 To ds.OutData.GetUpperBound(1)
                ' The "R" format with the invariant culture writes full-precision values with a
                ' '.' decimal separator in any locale, each value led by a space.
                ofile.Write(" " & ds.OutData(i, j).ToString("R", Globalization.CultureInfo.InvariantCulture))
            Next
            ofile.WriteLine()
        Next
        For j = 0 To ds.OutData.GetUpperBound(1)
            ' The titles arrays are 1-based, so column j's name is at j + 1.
            ofile.WriteLine(ds.ColumnTitles(j + 1))
        Next
        For i = 0 To ds.OutData.GetUpperBound(0)
            ofile.WriteLine(ds.RowTitles(i + 1))
        Next
        ofile.Close()
    End Sub

    ''' <summary>
    ''' FACTOR's variance table goes to frmFactor; on OK the chosen number of factors is computed,
    ''' giving the scores file CLUST clusters on and the loadings. Returns the dialog's result.
    ''' </summary>
    Private Function RunFactor(ByVal segFile As String, ByVal nObs As Integer, ByVal nVars As Integer, _
                               ByRef nFactor As Integer, ByRef loadings(,) As Double) As DialogResult
        Dim ret As Long
        ' All FACTOR outputs are named after segFile, so RunAnalysis can find ".scores" and
        ' ".factordia" without being handed the names.
        Dim varFile As String = segFile & ".var"
        Dim frmF As New frmFactor
        Dim var(nVars) As Double, cumvar(nVars) As Double

        ' This first call passes 0 factors and writes the variance table that frmFactor shows.
        FACTOR(ret, segFile, "", varFile, segFile & ".factordia", CLng(nObs), CLng(nVars), 0)
        If ret <> 0 Then
            MsgBox(FortranErrorDat.ToString(CInt(ret)), MsgBoxStyle.Exclamation, "Marketing Engineering for Excel Error")
            Return DialogResult.Cancel
        End If
        frmF.InitData(varFile, var, cumvar)
        ' The dialog result is returned as it is, so Retry reaches RunAnalysis and the options
        ' dialog is shown again.
        RunFactor = frmF.ShowDialog()
        If RunFactor <> DialogResult.OK Then Exit Function

        ' Capped at the variable count; choosing 8 factors with 5 variables gives 5.
        nFactor = Math.Min(CInt(frmF.numFactors.Value), nVars)
        frmF.Dispose()
        ' The second call with the chosen count writes the scores file CLUST clusters on and
        ' rewrites the diagnostics the loadings are read from.
        FACTOR(ret, segFile, "", segFile & ".scores", segFile & ".factordia", CLng(nObs), CLng(nVars), CLng(nFactor))
        If ret <> 0 Then
            MsgBox(FortranErrorDat.ToString(CInt(ret)), MsgBoxStyle.Exclamation, "Marketing Engineering for Excel Error")
            Return DialogResult.Cancel
        End If
        ' Sized variables by factors, matching the table RunAnalysis writes.
        ReDim loadings(nVars - 1, nFactor - 1)
        Dim fa As New Factor
        fa.GetFactorLoading(segFile & ".factordia", nVars, nFactor, loadings)
    End Function

    ''' <summary>
    ''' Variables by clusters plus an Overall column, from MeanTable (clusters 0 to numClust - 1, the
    ''' overall mean at numClust) starting at entry first. Highlighting marks the lowest (red) and
    ''' highest (green) cluster mean, or the means outside the overall mean ± 1.96 standard errors.
    ''' Returns the next free row.
    ''' </summary>
    Private Function WriteMeansTable(ByRef wks As Object, ByVal row As Integer, ByVal title As String, ByVal subtitle As String, _
                                     ByRef titles() As String, ByVal first As Integer, ByVal count As Integer, ByVal numClust As Integer, _
                                     ByRef MeanTable() As Array, ByRef memberCount() As Integer, ByRef variance() As Double, _
                                     ByRef frmSetup As frmClustAnalysis) As Integer
        Dim i, j, lo, hi As Integer
        Dim mean, overall As Double

        ' numClust + 1 columns leave room for the Overall column.
        FormatGrid(wks, row, 2, count, numClust + 1, title, subtitle, 0, "Variables", "Clusters")
        For j = 0 To numClust - 1
            wks.Cells(row + 2, 3 + j).Value = "Cluster " & (j + 1)
        Next
        wks.Cells(row + 2, 3 + numClust).Value = "Overall"
        For i = 0 To count - 1
            wks.Cells(row + 3 + i, 2).Value = titles(i + 1)
            overall = MeanTable(numClust)(first + i)
            ' lo and hi start at cluster 0 and move only on a strict comparison, so ties keep the
            ' earlier cluster; means 2, 5, 5 give hi = 1.
            lo = 0
            hi = 0
            For j = 0 To numClust - 1
                mean = MeanTable(j)(first + i)
                wks.Cells(row + 3 + i, 3 + j).Value = mean
                If mean < MeanTable(lo)(first + i) Then lo = j
                If mean > MeanTable(hi)(first + i) Then hi = j
                ' Empty clusters are skipped, which avoids dividing by a zero size. With variance
                ' 4 and 16 members the limit is 1.96 × 0.5 = 0.98.
                If frmSetup.radioHighlightStats.Checked And memberCount(j) > 0 Then
                    ' variance is indexed from 0 for this table, while MeanTable is indexed from
                    ' first + i.
                    If Math.Abs(mean - overall) > 1.96 * Math.Sqrt(variance(i) / memberCount(j)) Then
                        wks.Cells(row + 3 + i, 3 + j).Font.Bold = True
                        wks.Cells(row + 3 + i, 3 + j).Font.ColorIndex = IIf(mean > overall, colorIndexGreen, colorIndexRed)
                    End If
                End If
            Next
            wks.Cells(row + 3 + i, 3 + numClust).Value = overall
            ' Done after the cluster loop, so if every mean is equal then lo = hi = 0 and the
            ' later green wins on cluster 1.
            If frmSetup.radioHighlightLoHi.Checked Then
                wks.Cells(row + 3 + i, 3 + lo).Font.Bold = True
                wks.Cells(row + 3 + i, 3 + lo).Font.ColorIndex = colorIndexRed
                wks.Cells(row + 3 + i, 3 + hi).Font.Bold = True
                wks.Cells(row + 3 + i, 3 + hi).Font.ColorIndex = colorIndexGreen
            End If
        Next
        ' The next table starts two blank rows after the last variable row, at row + count + 5.
        Return row + count + 5
    End Function

End Class
