' Calibrates one response curve per segment and writes each curve into the worksheet as a live
' formula. A dialog picks the model and the diagnostics option, and can save both as workbook
' defaults. Three Excel InputBox prompts then select the calibration, base and recommended ranges,
' and the code checks that their segment counts agree. For each segment it normalises the data,
' seeds a simplex by random search and refines it with repeated amebsa runs. It then writes the
' fitted formula into the recommended range. _model, _relativeEffort and _relativeOutcome are
' shared class state that the formula-building step reads after fitting.
Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Excel.Constants
Imports Microsoft.Office.Interop.Excel.XlReferenceStyle

Partial Public Class ResourceAllocation

#Region " Calibration "

    ''' <summary>
    ''' Have the user define the calibration range (first column is different efforts,
    ''' and the second column are outcomes), then call the calibration module.
    ''' </summary>
    Public Sub RunCalibration(ByRef applicationObject As Object, ByVal bDemo As Boolean)
        Trace.WriteLine("    ReAllocator:  Running calibration")
        Trace.Flush()

        ' The help file path and topic 8000 are handed to all three InputBox prompts as their help
        ' context.
        helpFile = InstallInfo.GetPath(False) & "ME4XL.chm"
        Dim HelpTopicID As Integer = 8000

        ' The form is created before the Try so that the Finally block can dispose it on every
        ' exit, including each early Exit Sub.
        Dim frmCal As New frmRACalibrate
        Try

        Dim wb As Workbook = applicationObject.ActiveWorkbook
        ' An invalid workbook ends the run before any dialog appears, so no defaults are read or
        ' written.
        If Not Utils.ValidWB(wb) Then Exit Sub
        frmCal.cbDiagnostics.Checked = GetDefaultCalibrationDiag(wb) 'default
        frmCal.cbFunction.Checked = GetDefaultFunctionalFormCheck(wb) 'default
        Dim model As String
        If frmCal.cbFunction.Checked Then 'change default
            ' Only the strings "Adbudg", "Exp" and "Logit" select a radio button. Any other stored
            ' value, such as the "None" saved below, leaves the form's own default selection.
            model = GetDefaultFunctionalForm(wb)
            If model = "Adbudg" Then
                frmCal.rbAdbudg.Checked = True
            ElseIf model = "Exp" Then
                frmCal.rbExp.Checked = True
            ElseIf model = "Logit" Then
                frmCal.rbLogit.Checked = True
            End If
        End If

        If frmCal.ShowDialog = DialogResult.Cancel Then
            Trace.WriteLine("        cancelled...")
            Trace.Flush()
            Exit Sub
        End If
        ' Defaults are saved only when the user ticks the save option. An unticked function box is
        ' stored as "None".
        If frmCal.chkSaveChoice.Checked Then
            SetDefaultCalibrationDiag(wb, frmCal.cbDiagnostics.Checked)
            If frmCal.cbFunction.Checked Then
                If frmCal.rbAdbudg.Checked Then
                    SetDefaultFunctionalForm(wb, "Adbudg")
                ElseIf frmCal.rbExp.Checked Then
                    SetDefaultFunctionalForm(wb, "Exp")
                ElseIf frmCal.rbLogit.Checked Then
                    SetDefaultFunctionalForm(wb, "Logit")
                End If
            Else
                SetDefaultFunctionalForm(wb, "None")
            End If
        End If

        Dim workCellRange As String

' Target of the GoTo used when segment counts disagree. Every pass re-reads the stored defaults
' and prompts for all three ranges again.
SelectRanges:
        'get Calibration range
        workCellRange = GetDefaultCalibration(wb)
        Trace.WriteLine("        Calibration range at " & workCellRange)
        Trace.Flush()
        ' InputBox Type 8 asks Excel for a range selection. The result is used late-bound, which
        ' Option Strict Off allows.
        Dim calrange As Object = applicationObject.InputBox("Please select Calibration Data." & vbCr & _
                       vbCr & "The first column should contain different levels, " & _
                       "followed by a column with estimated outcome levels, " & _
                       "one pair per segment.  The first row should include headings.", , _
                    workCellRange, , , helpFile, HelpTopicID, 8)
        ' Stores a sheet-qualified R1C1 address of the selection in RAPref. It is written back to
        ' the hidden sheet only when the save option is ticked.
        RAPref.CalibrationRange = "''" & calrange.Worksheet.Name & "'!" & calrange.AddressLocal(, , xlR1C1)

        'get Base range
        workCellRange = GetDefaultBaseScenario(wb)
        Trace.WriteLine("        Base scenario range at " & workCellRange)
        Trace.Flush()
        Dim baseRangeRef As Object = applicationObject.InputBox("Please select Base Scenario Data." & vbCr & _
                       vbCr & "The first row should contain segment names, " & _
                       "and the next two rows should contain current efforts " & _
                       "and current outcomes.", , _
                    workCellRange, , , helpFile, HelpTopicID, 8)
        RAPref.BaseScenarioCellRange = "''" & baseRangeRef.Worksheet.Name & "'!" & baseRangeRef.AddressLocal(, , xlR1C1)

        'get Recom range
        workCellRange = GetDefaultRecommendedScenario(wb)
        Trace.WriteLine("        Rec. scenario range at " & workCellRange)
        Trace.Flush()
        Dim recRangeRef As Object = applicationObject.InputBox("Please select Recommended Scenario Data." & vbCr & _
                       vbCr & "The first row should contain segment names, " & _
                       "and the next two rows should contain placeholders " & _
                       "for recommended efforts and predicted outcomes.", , _
                    workCellRange, , , helpFile, HelpTopicID, 8)
        RAPref.RecommendedScenarioCellRange = "''" & recRangeRef.Worksheet.Name & "'!" & recRangeRef.AddressLocal(, , xlR1C1)

        If frmCal.chkSaveChoice.Checked Then
            ' The segment count is taken from the recommended range's column count and saved
            ' together with the range addresses.
            RAPref.NoOfSegments = recRangeRef.Columns.Count
            WriteCellRanges(wb.Worksheets(HiddenSheetName), RAPref)
        End If

        Dim i As Integer
        Dim j As Integer
        Dim nCols As Integer
        ' Each segment needs one column in the base and recommended ranges and an effort/outcome
        ' pair in the calibration range. For example, 4 segments require 4, 4 and 8 columns; any
        ' other shape offers Retry or Cancel.
        If baseRangeRef.Columns.Count = recRangeRef.Columns.Count And baseRangeRef.Columns.Count * 2 = calrange.Columns.Count Then
            nCols = baseRangeRef.Columns.Count
            Trace.WriteLine("        " & nCols & " segments.")
            Trace.Flush()
        Else
            Trace.WriteLine("        !! # of segments do not match.")
            Trace.Flush()
            If MessageBox.Show("Please select same number of segments.", "Scenario selection error.", _
                               MessageBoxButtons.RetryCancel, MessageBoxIcon.Error) = DialogResult.Cancel Then Exit Sub
            GoTo SelectRanges
        End If

        Dim nm As New Amebsa
        Dim CalData(calrange.Rows.Count, 1) As Double
        Dim scalesize(2, 2) As Double
        ' CalMatrix uses 1-based indices that match Excel's Cells. Row 1 holds headings and is
        ' skipped, and only the even (outcome) columns are read. A cell that cannot be stored as a
        ' Double is selected for the user, and the run stops.
        Dim CalMatrix(calrange.Rows.Count, calrange.Columns.Count) As Double
        For j = 2 To calrange.Rows.Count
            For i = 2 To calrange.Columns.Count Step 2
                Try
                    CalMatrix(j, i) = calrange.Cells(j, i).Value
                Catch e As Exception
                    calrange.Worksheet.Activate()
                    calrange.Activate()
                    calrange.Cells(j, i).Activate()
                    calrange.Cells(j, i).Activate()
                    MessageBox.Show("Problem with the selected cell.  Please fix.", "ME4XL Data Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End Try
            Next
        Next

        Trace.WriteLine("   Demo?  " & bDemo)
        Trace.Flush()
        Dim savedhash As String
        ' In demo mode, the hash of the outcome values must match the hash saved on the hidden
        ' sheet. Otherwise the demo message is shown and nothing is calibrated.
        If bDemo Then
            Dim calhash As String = Licensing.Findhash(CalMatrix)
            savedhash = Licensing.GetDefaultHash(wb, HiddenSheetName)
            If String.Compare(calhash, savedhash) <> 0 Then
                Trace.WriteLine("Saved:  " & savedhash)
                Trace.Flush()
                Licensing.MessageBoxCommercialDemo()
                Exit Sub
            End If
        End If

        Dim chosenDim As Integer
        Dim vtx(,) As Double
        Dim fstar() As Double
        Dim pavg() As Double
        Dim x() As Double
        ' The exponential model has two parameters and so needs a 3-vertex simplex; the other
        ' models have three parameters and use 4 vertices. vtx holds one row per vertex, fstar one
        ' objective value per vertex, and pavg the best point found.
        If frmCal.rbExp.Enabled And frmCal.rbExp.Checked Then
            Trace.WriteLine("        Creating 2-dim 3pt simplex")
            Trace.Flush()
            ReDim vtx(2, 1)  '3 pts
            ReDim fstar(2)  '3 pts
            ReDim pavg(1)  ' 2-dimensional
            ReDim x(1)
            chosenDim = 2
        Else
            Trace.WriteLine("        Creating 3-dim 4pt simplex")
            Trace.Flush()
            ReDim vtx(3, 2) '4 pts
            ReDim fstar(3) '4 pts
            ReDim pavg(2) '3-dimensional
            ReDim x(2)
            chosenDim = 3
        End If

        ' With no functional form chosen, AdBudg is used.
        If frmCal.cbFunction.Checked Then
            If frmCal.rbAdbudg.Checked Then
                Trace.WriteLine("        user using AdBudg")
                Trace.Flush()
                _model = ResponseModel.AdBudg
            ElseIf frmCal.rbExp.Checked Then
                Trace.WriteLine("        user using Exponential")
                Trace.Flush()
                _model = ResponseModel.Exp
            ElseIf frmCal.rbLogit.Checked Then
                Trace.WriteLine("        user using Logit")
                Trace.Flush()
                _model = ResponseModel.Logit
            End If
        Else
            Trace.WriteLine("        default of adbudg")
            Trace.Flush()
            _model = ResponseModel.AdBudg
        End If

        Dim iseed As Integer
        ' The seed is fixed and nonzero, so the Random sequence, and therefore the starting
        ' simplex and probes, repeat on every run.
        iseed = 2006
        Dim r As Random
        If iseed = 0 Then r = New Random() Else r = New Random(iseed)

        Dim iCalDiagRow As Integer
        Dim wbCalcDiag As Object
        ' A single diagnostics workbook is created for the whole run. iCalDiagRow is passed to
        ' each segment's diagnostics call.
        If frmCal.cbDiagnostics.Checked Then
            wbCalcDiag = applicationObject.Workbooks.Add
            wbCalcDiag.Sheets(1).Name = "Diagnostics"
            iCalDiagRow = 0
        End If
        ' CalData row j (1-based, row 0 unused) holds data point j. Column 0 is the outcome and
        ' column 1 the effort.
        ReDim CalData(calrange.Rows.Count - 1, 1)
        Dim maxEff As Double
        Dim maxOut As Double
        Dim fx As Double
        Dim fy As Double
        Dim vertexToChangeLow As Integer
        Dim vertexToChangeHigh As Integer
        ' Segment i reads effort from calibration column 2i-1 and outcome from column 2i. For
        ' example, segment 2 uses columns 3 and 4.
        For i = 1 To nCols
            maxEff = 1
            maxOut = 0
            With recRangeRef
                ' The recommended effort cell starts as a copy of the base effort, so the formula
                ' written below first evaluates at the current effort.
                .Cells(2, i).Value = baseRangeRef.Cells(2, i).Value
            End With
            ' The flags are cleared before CheckRelativity so that a previous segment's values do
            ' not carry over.
            _relativeEffort = False
            _relativeOutcome = False
            CheckRelativity(calrange, i)
            Trace.WriteLine("       Segment " & i & " effort  is relative? " & _relativeEffort)
            Trace.WriteLine("       Segment " & i & " outcome is relative? " & _relativeOutcome)

            Dim bHoldingValue As Boolean = False
            For j = 1 To calrange.Rows.Count - 1
                'read calibration data, which may or may not be relative
                Dim effort As Object = calrange.Cells(j + 1, 2 * i - 1).Value
                If Not _relativeEffort Then
                    'convert abs to relative
                    CalData(j, 1) = TextToDouble(effort, maxEff) / TextToDouble(calrange.Cells(calrange.Rows.Count / 2 + 1, 2 * i - 1).Value)
                    bHoldingValue = True
                Else
                    CalData(j, 1) = TextToDouble(effort, maxEff)
                End If
                ' maxEff starts at the first raw effort and then tracks the largest one.
                If j = 1 Or TextToDouble(effort) > maxEff Then
                    maxEff = TextToDouble(effort)
                End If
                Dim outcome As Object = calrange.Cells(j + 1, 2 * i).Value
                ' The outcome is divided by the middle-row outcome in two cases. The first is no
                ' functional form chosen and an outcome that is not relative. The second is a
                ' functional form chosen and outcome relativity differing from effort relativity.
                ' _relativeEffort still holds CheckRelativity's value here.
                If (Not frmCal.cbFunction.Checked And Not _relativeOutcome) _
                    Or (frmCal.cbFunction.Checked And (Not _relativeOutcome = _relativeEffort)) Then
                    CalData(j, 0) = TextToDouble(outcome) / calrange.Cells(calrange.Rows.Count / 2 + 1, 2 * i).Value
                Else
                    CalData(j, 0) = TextToDouble(outcome)
                End If
                ' maxOut is the largest stored outcome. It bounds the random range of the third
                ' parameter.
                If j = 1 Or CalData(j, 0) > maxOut Then
                    maxOut = CalData(j, 0)
                End If
            Next j
            ' Once absolute efforts have been divided, effort counts as relative when the formula
            ' is built.
            If bHoldingValue Then _relativeEffort = True

            ' Column 0 of scalesize rows 1 and 2 starts at 150.6 and grows at each later stage.
            ' Column 1 starts at Double.MaxValue and feeds the exit test of the final loop.
            scalesize(1, 0) = 150.6
            scalesize(1, 1) = Double.MaxValue
            scalesize(2, 0) = 150.6
            scalesize(2, 1) = Double.MaxValue

            Dim ftol As Double
            ftol = 0.0001
            Dim tmp As Double
            Dim k As Integer
            ' Builds chosenDim+1 random vertices. Parameter 0 is CalData(5,0)-CalData(1,0) times a
            ' factor in [0.75,1.25), and parameter 1 lies in [0,2). Parameter 2 is
            ' 1+r.Next(n)/4000; for example, maxOut-CalData(1,0)=0.4 gives n=2000 and a value in
            ' [1,1.5). The best vertex sets fx and pavg, and the worst sets fy.
            For j = 0 To chosenDim
                tmp = r.NextDouble
                vtx(j, 0) = (CalData(5, 0) - CalData(1, 0)) * (1 + 0.5 * tmp - 0.25)
                tmp = r.NextDouble
                vtx(j, 1) = 2 * tmp
                If chosenDim > 2 Then
                    vtx(j, 2) = 1 + r.Next(CInt((maxOut - CalData(1, 0)) * 5000)) / 4000
                End If
                For k = 0 To chosenDim - 1
                    x(k) = vtx(j, k)
                Next
                fstar(j) = GenericSum(x, CalData, scalesize)
                If j = 0 Or fstar(j) < fx Then
                    x.CopyTo(pavg, 0)
                    fx = fstar(j)
                    vertexToChangeLow = j
                End If
                If j = 0 Or fstar(j) > fy Then
                    fy = fstar(j)
                    vertexToChangeHigh = j
                End If
            Next
            Dim iter As Integer
            iter = 0
            Do
                ' Runs 1001 random probes. Parameter 0 lies in [0, 2·(CalData(5,0)-CalData(1,0))),
                ' parameter 1 in [-5,5) and parameter 2 in [-maxOut,maxOut); maxOut=1 gives
                ' r.Next(5000)/2500-1. A probe better than fx overwrites the best vertex.
                ' Otherwise, one better than fy overwrites the worst vertex, and the worst is then
                ' searched for again.
                x(0) = (CalData(5, 0) - CalData(1, 0)) * r.NextDouble * 2
                x(1) = r.NextDouble * 10 - 5
                If chosenDim > 2 Then
                    x(2) = r.Next(CInt(maxOut * 5000)) / 2500 - maxOut
                End If
                Dim curFn As Double
                curFn = GenericSum(x, CalData, scalesize)
                If curFn < fx Then
                    fx = curFn
                    fstar(vertexToChangeLow) = curFn
                    For j = 0 To chosenDim - 1
                        vtx(vertexToChangeLow, j) = x(j)
                        pavg(j) = x(j)
                    Next
                ElseIf curFn < fy Then
                    fy = curFn
                    fstar(vertexToChangeHigh) = curFn
                    For j = 0 To chosenDim - 1
                        vtx(vertexToChangeHigh, j) = x(j)
                    Next
                    For j = 0 To chosenDim
                        If fstar(j) > fy Then
                            fy = fstar(j)
                            vertexToChangeHigh = j
                        End If
                    Next
                End If
                iter += 1
            Loop While iter <= 1000

            ' Three staged calls share vtx, fstar, pavg and fx, so each stage continues from the
            ' previous one. ftol goes 1e-4, 1e-5, 1e-6, and scalesize column 0 goes 150.6, 4518,
            ' 135540. A negative maxiter after a call is logged as non-convergence.
            Dim maxiter As Integer
            maxiter = 2000
            Dim functol As Double = 0.0
            functol = fy
            nm.amebsa(AddressOf GenericSum, CalData, scalesize, chosenDim, vtx, fstar, pavg, fx, maxiter, ftol, functol, iseed)
            If maxiter < 0 Then Trace.WriteLine("RA:RC:S1:  " & i.ToString & " did not converge.")
            ftol = ftol / 10
            scalesize(1, 0) *= 30
            scalesize(2, 0) *= 30
            maxiter = 3000
            functol = fy / 3
            nm.amebsa(AddressOf GenericSum, CalData, scalesize, chosenDim, vtx, fstar, pavg, fx, maxiter, ftol, functol, iseed)
            If maxiter < 0 Then Trace.WriteLine("RA:RC:S2:  " & i.ToString & " did not converge.")
            ftol = ftol / 10
            maxiter = 3000
            scalesize(1, 0) *= 30
            scalesize(2, 0) *= 30
            functol = functol / 10
            nm.amebsa(AddressOf GenericSum, CalData, scalesize, chosenDim, vtx, fstar, pavg, fx, maxiter, ftol, functol, iseed)
            If maxiter < 0 Then Trace.WriteLine("RA:RC:S3:  " & i.ToString & " did not converge.")
            ' might have multiple solutions for adbudg[0] and adbudg[4], so scale up first one
            ' and tighten convergence criteria
            k = 150
            Do
                ' Each pass tightens the targets further: functol is fx·(k/2010)^9, which at k=150
                ' is about 7e-11·fx. ftol shrinks by 10% and the scale grows by 50%.
                functol = fx * ((k / 2010) ^ 9)
                ftol = ftol * 0.9
                scalesize(1, 0) *= 1.5
                scalesize(2, 0) *= 1.5
                maxiter = 3000
                nm.amebsa(AddressOf GenericSum, CalData, scalesize, chosenDim, vtx, fstar, pavg, fx, maxiter, ftol, functol, iseed)
                If maxiter < 0 Then Trace.WriteLine("RA:RC:S[" & k.ToString & "]:  " & i.ToString & " did not converge.")
                k -= 1
            Loop While k > 0 And Not maxiter = 5000 And scalesize(1, 1) + scalesize(2, 1) > 0.0000001

            ' Only the final call's maxiter is checked, and the segment is named by its base
            ' heading.
            If maxiter < 0 Then
                Trace.WriteLine("***** " & baseRangeRef.Cells(1, i).Value & " did not converge")
                Trace.Flush()

            End If

            ' The effort cell is referenced without a sheet name, so the formula written into the
            ' same range points at its own sheet. When effort is relative, it is divided by the
            ' sheet-qualified base effort; for example, 120/100 gives 1.2.
            Dim recaddress As String = recRangeRef.Cells(2, i).AddressLocal
            Dim recAdd2 As String = String.Empty
            Dim outValue As String = String.Empty
            If _relativeEffort Then
                recAdd2 = "/'" & CStr(baseRangeRef.Worksheet.Name).Replace("'", "''") & "'!" & baseRangeRef.Cells(2, i).AddressLocal()
            End If
            Dim strFormat As String = calrange.Cells(2, 2).NumberFormat
            ' The base outcome cell becomes a multiplier in front of the whole expression, turning
            ' a relative prediction back into an absolute one. Given at least one data row, this
            ' happens when no functional form is chosen or when effort was already relative in the
            ' data (bHoldingValue false).
            If frmCal.cbFunction.Checked = False Or Not (_relativeOutcome = _relativeEffort And Not _relativeOutcome) And Not bHoldingValue Then
                outValue = "'" & CStr(baseRangeRef.Worksheet.Name).Replace("'", "''") & "'!" & baseRangeRef.Cells(3, i).AddressLocal() & "*"
            End If
            recaddress = recaddress & recAdd2

            Dim recvIndex As Integer
            ' This is the middle data point: 9 points give (9+1)/2 = 5.
            recvIndex = (CalData.GetUpperBound(0) + 1) / 2
            Dim formula As String
            ' Each formula is a fitted constant plus the model curve in the effort reference. The
            ' constant CalData(1,0)+(CalData(recvIndex,0)-model at the reference effort) shifts
            ' the curve so that it passes through the middle calibration point.
            Select Case _model
                Case ResponseModel.AdBudg
                    If frmCal.cbFunction.Checked = False Then
                        If _relativeEffort = False Then
                            recaddress = recaddress & "/'" & CStr(baseRangeRef.Worksheet.Name).Replace("'", "''") & "'!" & baseRangeRef.Cells(2, i).AddressLocal()
                        End If
                        formula = (CalData(1, 0) + (CalData(recvIndex, 0) - ModAdbudg(1, pavg(0), CalData(1, 0), pavg(1), pavg(2)))) & "+" & pavg(0) & "*Power(" & recaddress & "," & pavg(1) & ")/(Power(" & recaddress & "," & pavg(1) & ")+" & pavg(2) & ")"
                    Else 'recommended rel
                        formula = (CalData(1, 0) + (CalData(recvIndex, 0) - ModAdbudg(CalData(recvIndex, 1), pavg(0), CalData(1, 0), pavg(1), pavg(2)))) & "+" & pavg(0) & "*Power(" & recaddress & "," & pavg(1) & ")/(Power(" & recaddress & "," & pavg(1) & ")+" & pavg(2) & ")"
                    End If
                Case ResponseModel.Exp
                    formula = (CalData(1, 0) + (CalData(recvIndex, 0) - ModExponent(CalData(recvIndex, 1), pavg(0), CalData(1, 0), pavg(1)))) & "+" & pavg(0) & "*(1-EXP(-" & pavg(1) & "*" & recaddress & "))"
                Case ResponseModel.Logit
                    formula = (CalData(1, 0) + (CalData(recvIndex, 0) - ModLogit(CalData(recvIndex, 1), pavg(0), CalData(1, 0), pavg(1), pavg(2)))) & "+" & pavg(0) & "/(1+EXP(-" & pavg(1) & "*" & recaddress & "-" & pavg(2) & "))"
            End Select
            ' The result has the shape =[base outcome*](constant+curve), with the fitted numbers
            ' inserted as text.
            formula = "=" & outValue & "(" & formula & ")"
            Trace.WriteLine("f(" & i & ")" & formula)
            Trace.Flush()
            ' The formula goes in row 3 below the recommended effort in row 2, so the prediction
            ' recalculates whenever the effort is edited.
            recRangeRef.Cells(3, i).Formula = formula
            If frmCal.cbDiagnostics.Checked Then
                'write out pts and objFn
                If frmCal.cbFunction.Checked = False And _relativeEffort = False Then
                    AddCalibrationDiagnostics(wbCalcDiag, i, CalData, pavg, iCalDiagRow, _
                                            baseRangeRef.Cells(1, i).Value, True)
                Else
                    AddCalibrationDiagnostics(wbCalcDiag, i, CalData, pavg, iCalDiagRow, _
                                            baseRangeRef.Cells(1, i).Value, False)
                End If
            End If
        Next
        Finally
            ' Runs on every exit path, including Cancel, errors and the demo check.
            frmCal.Dispose()
        End Try

    End Sub

#End Region

End Class
