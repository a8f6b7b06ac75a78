' Runs the resource allocation optimization for the active Excel workbook. RunAnalysis first moves
' through a loop of dialogs and range pickers: options, base and recommended scenarios, target
' cell, and optional constraints. Each step saves its choices into RAPreferences, and any Retry
' answer sends the loop back to an earlier step. After the loop it builds an Optimizer from those
' choices and runs it. It can also write a diagnostics workbook.
Imports System.Math
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices
Imports System.Web
Imports Microsoft.Office.Core
Imports ConjointLib

Partial Public Class ResourceAllocation
    ''' <summary>
    ''' Path of the help file shown with each range prompt; it is rebuilt on every run from the
    ''' install path.
    ''' </summary>
    Public helpFile As String
    ''' <summary>
    ''' A new Optimizer is created on each run, after all dialogs have been accepted.
    ''' </summary>
    Private opt As Optimizer

    ''' <summary>
    ''' When bDemo is True, the base scenario data must match a hash stored in the workbook, or the
    ''' run stops before any optimization.
    ''' </summary>
    Public Sub RunAnalysis(ByRef applicationObject As Object, ByVal bDemo As Boolean)
        Dim pref As RAPreferences
        Dim AnalStep As AnalysisStep
        Dim sScenarioCells As String
        Dim i As Integer, j As Integer, k As Integer
        Dim arr(,) As Double
        Dim dataRange As Object
        Dim RecommendedDataRange As Object
        Dim TargetCellRange As Object
        helpFile = InstallInfo.GetPath(False) & "ME4XL.chm"
        Dim iTimeOut As Integer = 8000
        dataRange = Nothing
        RecommendedDataRange = Nothing
        TargetCellRange = Nothing
        Dim resourceAnalysis As New frmRAAnalysis()
        Dim resourceConstraints As frmRAConstraints = Nothing
        Dim analysisWorkbook As Workbook
        pref = New RAPreferences
        analysisWorkbook = applicationObject.ActiveWorkbook
        If Not Utils.ValidWB(analysisWorkbook) Then Exit Sub
        AnalStep = AnalysisStep.Analysis

        ' Moves between steps until one of them sets Run. Cancel at any prompt leaves the Sub
        ' without saving preferences or optimizing.
        While AnalStep <> AnalysisStep.Run
            Select Case AnalStep
                Case AnalysisStep.Analysis
                    ' The checkboxes start from defaults stored in the workbook. They are written
                    ' back only when the user ticks chkSaveChoice.
                    resourceAnalysis.cbConstraints.Checked = GetDefaultUseConstraints(analysisWorkbook)
                    resourceAnalysis.cbDiagnostics.Checked = GetDefaultAnalysisDiag(analysisWorkbook)
                    resourceAnalysis.cbDiagBaseRec.Checked = GetDefaultAnalysisChart(analysisWorkbook)
                    resourceAnalysis.cbShadow.Checked = GetDefaultAnalysisShadow(analysisWorkbook)
                    resourceAnalysis.cbSensitivity.Checked = GetDefaultAnalysisSensitivity(analysisWorkbook)
                    ' Cancel leaves before any defaults are saved.
                    If resourceAnalysis.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then Exit Sub
                    If resourceAnalysis.chkSaveChoice.Checked Then
                        SetDefaultAnalysisDiag(analysisWorkbook, resourceAnalysis.cbDiagnostics.Checked)
                        SetDefaultUseConstraints(analysisWorkbook, resourceAnalysis.cbConstraints.Checked)
                        SetDefaultAnalysisChart(analysisWorkbook, resourceAnalysis.cbDiagBaseRec.Checked)
                        SetDefaultAnalysisShadow(analysisWorkbook, resourceAnalysis.cbShadow.Checked)
                        SetDefaultAnalysisSensitivity(analysisWorkbook, resourceAnalysis.cbSensitivity.Checked)
                    End If
                    AnalStep = AnalysisStep.Scenarios
                Case AnalysisStep.Scenarios
                    sScenarioCells = GetDefaultBaseScenario(analysisWorkbook)
                    ' Excel's InputBox with type 8 returns a Range. When the user cancels it
                    ' returns a Boolean, so the TypeOf test below is what detects cancel.
                    dataRange = applicationObject.InputBox("Please select Base Scenario Data." & vbCr & vbCr & "The first row should contain segment names, and the next two rows should contain current efforts and current outcomes.", , sScenarioCells, , , helpFile, iTimeOut, 8)

                    If Not TypeOf dataRange Is Range Then Exit Sub
                    If IsNothing(dataRange) Then Exit Sub

                    ' Stores the chosen range as its sheet name followed by an R1C1 address, so
                    ' the range can be offered again as the default next time.
                    pref.BaseScenarioCellRange = "''" & dataRange.Worksheet.Name & "'!" & dataRange.AddressLocal(, , XlReferenceStyle.xlR1C1)

                    Trace.WriteLine("   Demo?  " & bDemo)
                    Trace.Flush()

                    If bDemo Then
                        Dim sHash As String
                        Dim storedHash As String
                        ' Row 1 holds segment names and is skipped. Only rows 2 onward are
                        ' converted with CDbl, so row 0, column 0 and row 1 of arr stay zero when
                        ' hashed.
                        ReDim arr(dataRange.Rows.Count, (dataRange.Columns.Count))

                        For i = 2 To (dataRange.Rows.Count)
                            For j = 1 To (dataRange.Columns.Count)
                                arr(i, j) = CDbl(dataRange.Cells(i, j).Value)
                            Next
                        Next
                        sHash = Licensing.Findhash(arr)
                        storedHash = Licensing.GetDefaultHash2(analysisWorkbook, HiddenSheetName)

                        ' Any difference between the computed and stored hash ends the run in demo
                        ' mode.
                        If (String.Compare(sHash, storedHash) <> 0) Then
                            Trace.WriteLine("Saved:  " & storedHash)
                            Trace.Flush()
                            Licensing.MessageBoxCommercialDemo()
                            Exit Sub

                        End If

                    End If

                    sScenarioCells = GetDefaultRecommendedScenario(analysisWorkbook)

                    RecommendedDataRange = applicationObject.InputBox("Please select Recommended Scenario Data." & vbCr & vbCr & "The first row should contain segment names, and the next two rows should contain placeholders for recommended efforts and predicted outcomes.", , sScenarioCells, , , helpFile, iTimeOut, 8)
                    If Not TypeOf RecommendedDataRange Is Range Then Exit Sub
                    pref.RecommendedScenarioCellRange = "''" & RecommendedDataRange.Worksheet.Name & "'!" & RecommendedDataRange.AddressLocal(, , XlReferenceStyle.xlR1C1)

                    Dim bCheck As Boolean

                    ' VB reads this as (count = count) = False, so the branch runs when the two
                    ' ranges have different column counts.
                    If dataRange.Columns.Count = RecommendedDataRange.Columns.Count = False Then

                        If MessageBox.Show("Please select same number of segments.", "Scenario selection error.", MessageBoxButtons.RetryCancel, MessageBoxIcon.Error) = System.Windows.Forms.DialogResult.Retry Then
                            AnalStep = AnalysisStep.Scenarios
                        Else
                            AnalStep = AnalysisStep.Analysis
                        End If
                    Else
                        ' Each column is one segment, so the segment count is the base range's
                        ' column count.
                        pref.NoOfSegments = CStr(dataRange.Columns.Count)
                        bCheck = True
                        j = 1
                        ' Scans row 3 of the recommended range. It stops at the first column whose
                        ' formula is empty, which means no predicted-outcome equation is there.
                        While j <= RecommendedDataRange.Columns.Count And bCheck
                            If RecommendedDataRange.Cells(3, j).Formula = "" Then
                                bCheck = False
                            End If
                            j = j + 1
                        End While

                        If bCheck Then
                            ' The segment count is kept for the later constraint counting and
                            ' input cell setup.
                            _iSegments = dataRange.Columns.Count
                            AnalStep = AnalysisStep.TargetCell
                        Else

                            If MessageBox.Show("Please calibrate model, or reselect a different range with equations in the last row.", "Scenario selection error.", MessageBoxButtons.RetryCancel, MessageBoxIcon.Error) = System.Windows.Forms.DialogResult.Retry Then
                                AnalStep = AnalysisStep.Scenarios
                            Else
                                Exit Sub
                            End If
                        End If
                    End If
                Case AnalysisStep.TargetCell

                    sScenarioCells = GetDefaultTargetCell(analysisWorkbook)
                    TargetCellRange = applicationObject.InputBox("Please select one cell for Target Net Margins.", , sScenarioCells, , , helpFile, iTimeOut, 8)
                    If Not TypeOf TargetCellRange Is Range Then Exit Sub
                    pref.TargetCellRange = "''" & TargetCellRange.Worksheet.Name & "'!" & TargetCellRange.AddressLocal(, , XlReferenceStyle.xlR1C1)

                    ' The range must be exactly 1 by 1; a 1x2 selection fails the column test.
                    If TargetCellRange.Rows.Count <> 1 Or TargetCellRange.Columns.Count <> 1 Then
                        If MessageBox.Show("Please select only one cell for the target range.", "Target cell selection error.", MessageBoxButtons.RetryCancel, MessageBoxIcon.Error) = System.Windows.Forms.DialogResult.Retry Then
                            AnalStep = AnalysisStep.TargetCell
                        Else
                            AnalStep = AnalysisStep.Analysis
                        End If
                    Else
                        ' The constraints dialog is skipped entirely when constraints are off.
                        If resourceAnalysis.cbConstraints.Checked Then AnalStep = AnalysisStep.Constraints Else AnalStep = AnalysisStep.Run
                    End If
                Case AnalysisStep.Constraints
                    ' The dialog needs the segment count and recommended ranges before Initialize.
                    ' Saved defaults are then loaded over the initialized state.
                    resourceConstraints = New frmRAConstraints
                    resourceConstraints.chkSaveChoice.Checked = resourceAnalysis.chkSaveChoice.Checked
                    resourceConstraints.NumSegments = dataRange.Columns.Count
                    resourceConstraints.SetRecommendedRanges(RecommendedDataRange)
                    resourceConstraints.Initialize()
                    LoadDefaultConstraints(analysisWorkbook, resourceConstraints)
                    If resourceAnalysis.cbConstraints.Checked Then

                        Select Case resourceConstraints.ShowDialog()
                            Case DialogResult.OK
                                AnalStep = AnalysisStep.Run
                                If resourceConstraints.chkSaveChoice.Checked Then
                                    SaveDefaultConstraints(analysisWorkbook, resourceConstraints)
                                End If
                            Case DialogResult.Cancel
                                Exit Sub
                            ' Retry from the constraints dialog returns to the first options
                            ' dialog.
                            Case DialogResult.Retry
                                AnalStep = AnalysisStep.Analysis
                        End Select
                    End If
            End Select
        End While
        ' if save is checked, save data
        If resourceAnalysis.chkSaveChoice.Checked Then WriteCellRanges(analysisWorkbook.Worksheets(HiddenSheetName), pref)

        ' From here on, dataRange, RecommendedDataRange and TargetCellRange are all set, because
        ' the loop only ends through the TargetCell or Constraints steps.
        opt = New Optimizer
        Trace.WriteLine("    Loading constraints into optimizer")
        Trace.Flush()
        Dim TotalConstraintAddress As Object = GetTotalConstraintAddress(analysisWorkbook, RecommendedDataRange)
        ' iSPrintCol refers to the same object as TotalConstraintAddress. It anchors the total
        ' constraint and is also passed to the diagnostics.
        Dim iSPrintCol As Object = TotalConstraintAddress
        If resourceAnalysis.cbConstraints.Checked = True Then
            'Calculate the number of constraints
            Dim iNoOfConstraints_Local As Integer = 0
            ' Index 0 is the total constraint and indices 1 to _iSegments are segments. A min and
            ' a max each count one constraint. When both are set and equal, they count as one. For
            ' example, min 2 and max 5 gives 2 constraints, while min 5 and max 5 gives 1.
            For i = 0 To _iSegments
                If resourceConstraints(i) = True Then iNoOfConstraints_Local = iNoOfConstraints_Local + 1
                If resourceConstraints.IsMax(i) = True Then iNoOfConstraints_Local = iNoOfConstraints_Local + 1
                If resourceConstraints(i) = True And resourceConstraints.IsMax(i) = True And resourceConstraints.GetMin(i) = resourceConstraints.GetMax(i) Then iNoOfConstraints_Local = iNoOfConstraints_Local - 1
            Next
            ' ReDim gives indices 0 to n, and iCount starts at 1, so the constraints are filled
            ' from index 1.
            ReDim opt.Constraints(iNoOfConstraints_Local)
            Dim iCount As Integer = 1
            For i = 0 To _iSegments
                If i = 0 Then
                    ' The total constraint uses its own address with zero offsets. Each segment i
                    ' uses the recommended range with offsets 1 and i-1.
                    EvaluateConstraints(opt, iSPrintCol, iCount, resourceConstraints, i, 0, 0)
                Else
                    EvaluateConstraints(opt, RecommendedDataRange, iCount, resourceConstraints, i, 1, i - 1)
                End If
            Next
            opt.numCon = iNoOfConstraints_Local
        Else
            opt.numCon = 0
        End If

        opt.numIC = _iSegments
        ' InputCells is filled from index 1, matching numIC. Each decision cell is one row below
        ' GetRow of the recommended range, in that segment's column. For example, if GetRow gives
        ' 10 and GetCol gives 3 with 4 segments, the cells are row 11, columns 3 to 6.
        ReDim opt.InputCells(_iSegments)
        For i = 1 To _iSegments
            opt.InputCells(i) = New Optimizer.TInputCell
            opt.InputCells(i).wks = RecommendedDataRange.Worksheet
            opt.InputCells(i).Row = GetRow(RecommendedDataRange) + 1
            opt.InputCells(i).Col = GetCol(RecommendedDataRange) + i - 1
        Next i
        opt.SetTargetCell(TargetCellRange)

        ' Screen updating is turned off only while the optimizer changes cells.
        applicationObject.ScreenUpdating = False
        opt.RunOptimization()
        applicationObject.ScreenUpdating = True

        If resourceAnalysis.cbDiagnostics.Checked Then
            Dim w As Object

            w = applicationObject.Workbooks.Add()

            ' Deletes sheets from the last down to index 2, so the new workbook keeps only its
            ' first sheet. A workbook with 3 sheets loses sheet 3, then sheet 2.
            j = w.Worksheets.Count

            Do While (j >= 2)
                w.Worksheets.Item(j).Delete()
                j = j - 1
            Loop

            ' Diagnostics receive the same ranges, dialogs and total constraint anchor that were
            ' used to build the optimizer.
            AddAnalysisDiagnostics(applicationObject, w, dataRange, RecommendedDataRange, TargetCellRange, resourceAnalysis, resourceConstraints, iSPrintCol)
        End If
    End Sub


End Class
