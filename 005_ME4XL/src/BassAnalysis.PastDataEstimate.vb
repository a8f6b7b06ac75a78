' Runs the past-data estimation step of the Bass analysis inside Excel. A dialog chooses between
' the plain and the generalized model, and Excel range prompts collect a parameter range and a
' past-data range. Both ranges are imputed and packed into the shared _pastData array. A seeded
' random simplex is then minimized by Amebsa against GBassSum or BassSum until both fitted
' coefficients fall strictly between 0 and 1, and the plain model is further refined by BeGradOpt.
' The coefficients and the market potential are written into a four-row column the user picks,
' while range addresses from earlier runs, read from the hidden sheet, preset the prompts.
Imports Microsoft.Office.Interop

Partial Public Class BassAnalysis


    ''' <summary>
    ''' Entry point for estimating two Bass coefficients from past data. Every early Exit Sub still
    ''' passes through the Finally block, so screen updating is always switched back on. The results
    ''' are left in class fields (_pastData, _rngBassParameters, _rngBassPastData, _iPastPeriods and
    ''' the like) for later steps, and are written to the chosen worksheet cells.
    ''' </summary>
    Public Sub RunEstimatedPastData(ByVal applicationObject As Object)


        ' True when the workbook has no hidden sheet yet, so the range prompts open without a
        ' stored default address.
        Dim bFirstPass As Boolean
        Dim mv As MissingValues
        Dim frm As frmBASSEstimatedPastData
        Dim obj As Object
        Dim oCurrentWb As Object
        Dim oCurrentWs As Object
        Dim oBassWS As Object
        Dim ex As Exception
        Dim default_value As Integer
        Dim inst As InstallInfo
        Dim ppstring As String
        Dim bEntireForecastColumn As Boolean

        Dim m, n1 As Double
        Dim p, q As Double()
        Dim state As Double(,)
        Dim i, j As Integer
        Dim data As Double()
        Dim ftol As Double
        Dim itmax As Integer
        Dim func As Double()
        Dim pvals As Double(,)
        Dim rtol As Double
        Dim tol As Double
        Dim MoreTries As Boolean
        Dim ameba As Amebsa
        Dim MaxTries As Integer
        ' A fixed seed gives the same sequence of random simplex vertices on every run, which
        ' makes fits repeatable.
        Dim rndseed As Integer 'so that we can get the same random starting point each time if desired
        Dim rnd As System.Random
        Dim tryy As Integer
        Dim L As Double
        Dim mvVariables As MissingValues
        Dim bg As BeGradOpt
        Dim xx As Double()
        Dim rng As Object

        Try
            oCurrentWb = Nothing
            oBassWS = Nothing
            bFirstPass = False
            bEntireForecastColumn = False
            mv = New MissingValues

            Trace.WriteLine("    RunEstimatedPastData:  Entered " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()

            'Make sure we have a valid workbook open
            xlApp = applicationObject
            ' xlApp is a class field, so the Excel application object stays available to the other
            ' members after this call returns.
            oCurrentWb = xlApp.ActiveWorkbook

            ' Leaves quietly, without a message, when Utils.ValidWB rejects the active workbook;
            ' the Finally block still runs.
            If Not Utils.ValidWB(oCurrentWb) Then
                Exit Sub
            End If

            'Get pointers to the active worksheet and its associated "hidden" worksheet.  This hidden sheet
            'contains preferences and other information which we might need to retrieve at this time
            oCurrentWs = oCurrentWb.ActiveSheet

            frm = New frmBASSEstimatedPastData
            ' Records which job is running in the shared _CurrentJob field before the dialog is
            ' shown.
            _CurrentJob = enBASS.EstimatePastData

            'look for the hidden sheet in the workbook.  Note that this workbook might be this very
            ' (hidden) sheet already in the case where we are about "reactivae" from a connection.
            Try
                Trace.WriteLine("    find hidden worksheet in original workbook " & Now.ToString("H:mm:ss:ffff"))
                Trace.Flush()
                ' Worksheets(name) raises a COM error when no sheet has that name; the inner Catch
                ' absorbs it and leaves oBassWS as Nothing, which selects the first-pass path
                ' below.
                oBassWS = oCurrentWb.Worksheets(HiddenSheetName)
                Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
                Trace.Flush()

            Catch ex
                Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
                Trace.Flush()
                'ME4Excel hidden worksheet is not found.  Not likely, since we are in BASS Analysis, but we'll
                'set it to nothing so we can continue on to run a Analysis anyway
            End Try

            If IsNothing(oBassWS) Then
                bFirstPass = True
            Else
                bFirstPass = False

                ' Presets the dialog's model choice from a flag stored beside its label on the
                ' hidden sheet. If the label is missing, Find returns Nothing and the Offset call
                ' raises, which lands in the outer Catch and shows an error box.
                If oBassWS.Cells.Find("Generalized Bass Model?").Offset(0, 1).Value = 1 Then
                    frm.BASSModel = True
                End If
            End If

            Trace.WriteLine("    Show RunEstimatedPastData Form " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()

            ' Any result other than OK skips the whole estimation and goes straight to the Finally
            ' block.
            If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' These flags are copied from the dialog into class fields so that later steps
                ' know which model was fitted and whether a diagnostic workbook was wanted.
                _bPastPeriodsAvailable = True
                _bDiagnosticWb = frm.DiagnosticWorkbook
                _bBassModelAvailable = frm.BASSModel
                Trace.WriteLine("    User clicked ""Next"". Start Estimate Past Data " & Now.ToString("H:mm:ss:ffff"))
                Trace.Flush()

                inst = New InstallInfo

                ' The generalized branch adds price and advertising columns and a potential that
                ' responds to price changes, and it fits with GBassSum. The plain branch fits with
                ' BassSum and adds a gradient refinement afterwards.
                If _bBassModelAvailable = True Then

                    '************************BASS Model Parameters**************************************

                    ppstring = "Please select Cell Range for Bass Parameters." + vbCrLf + vbCrLf + "The cells should contain Market Potential, Market Penetration, Market Growth Rate, Market Price Elasticity, and Advertising and Price Coefficients."
                    'Next, check to see if we already have a BASS Parameters cell range, 

                    If bFirstPass Then
                        ' Type 8 makes Excel's InputBox return a Range object, or False when the
                        ' user cancels. That is why the result is first tested with TypeOf and
                        ' then compared with False.
                        obj = xlApp.InputBox(ppstring, "BASS Analysis", Reflection.Missing.Value, Reflection.Missing.Value, Reflection.Missing.Value, InstallInfo.GetPath(False) & "Dolphin.chm", default_value, 8)
                    Else
                        ' On later runs the cell beside this label on the hidden sheet holds the
                        ' address from the previous run, and it is offered as the prompt's
                        ' default.
                        _rngBassParameters = oBassWS.Cells.Find("Bass Parameters Cell Range").Offset(0, 1)
                        obj = xlApp.InputBox(ppstring, "BASS Analysis", _rngBassParameters.Value, Reflection.Missing.Value, Reflection.Missing.Value, InstallInfo.GetPath(False) & "Dolphin.chm", default_value, 8)

                    End If

                    If TypeOf (obj) Is Excel.Range Then
                        If Not IsNothing(obj) Then

                            ' Stores the address in the form ''Sheet'!$A$1:$A$6, with the sheet
                            ' name wrapped in quotes and an extra leading apostrophe.
                            BASSPref.BASSParametersRange = "''" & obj.Worksheet.Name & "'!" & obj.Address.ToString

                            _rngBassParameters = obj
                            Trace.WriteLine("    Selected Bass Parameters Cell Range " & Now.ToString("H:mm:ss:ffff"))
                            Trace.Flush()

                            ' Only a warning: estimation goes on even when the second cell of the
                            ' parameter range is not zero.
                            If _rngBassParameters.Cells(2, 1).Value <> 0 Then
                                MessageBox.Show("Warning:  Generalized Bass is likely to perform better when Market Penetration Before Period 1 is equal to 0.  Check for a good fit before using results.", "ME4XL Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            End If

                        Else
                            Exit Sub
                        End If
                    ElseIf obj = False Then
                        Exit Sub
                    End If


                    Trace.WriteLine("    Get BASS Parameters. " & Now.ToString("H:mm:ss:ffff"))
                    Trace.Flush()
                    '************************Bass  Parameters Ends Here******************************************************


                    '************************Past Data Starts here***********************************************************
                    ppstring = "Please select Cell Range for Past Data." & vbCrLf & vbCrLf & "The first two columns should contain Adoptions and Cumulated Adoptions per period, the next two columns should contain Relative Price and Advertising levels."
                    'Next, check to see if we already have a Past Data cell range, 


                    If bFirstPass Then
                        obj = xlApp.InputBox(ppstring, "BASS Analysis", Reflection.Missing.Value, Reflection.Missing.Value, Reflection.Missing.Value, InstallInfo.GetPath(False) & "Dolphin.chm", default_value, 8)
                    Else
                        _rngBassPastData = oBassWS.Cells.Find("Bass Past Data Cell Range").Offset(0, 1)
                        obj = xlApp.InputBox(ppstring, "BASS Analysis", _rngBassPastData.Value, Reflection.Missing.Value, Reflection.Missing.Value, InstallInfo.GetPath(False) & "Dolphin.chm", default_value, 8)

                    End If

                    ' Same cancel handling as for the parameter range: a Range is accepted, while
                    ' a cancel (False) ends the method.
                    If TypeOf (obj) Is Excel.Range Then
                        If Not IsNothing(obj) Then

                            BASSPref.BASSPastDataRange = "''" & obj.Worksheet.Name & "'!" & obj.Address.ToString

                            _rngBassPastData = obj
                            Trace.WriteLine("    Selected Bass Parameters Cell Range " & Now.ToString("H:mm:ss:ffff"))
                            Trace.Flush()
                        Else
                            Exit Sub
                        End If
                    ElseIf obj = False Then
                        Exit Sub
                    End If

                    ''*************************************************************************************************
                    _consWeight = 100


                    ameba = New Amebsa

                    mvVariables = New MissingValues

                    ' Both ranges are imputed before anything is copied; a False result from
                    ' either call abandons the run without a message here.
                    If Not mvVariables.ImputeMissingValues(xlApp.ActiveWorkbook, _rngBassPastData, MissingValues.enLabelsAvailability.LabelsInRows, MissingValues.enModel.CrossSection) Then Exit Sub
                    If Not mv.ImputeMissingValues(xlApp.ActiveWorkbook, _rngBassParameters, MissingValues.enLabelsAvailability.LabelsInRows, MissingValues.enModel.CrossSection) Then Exit Sub

                    'Recaculate past data if any estimation is required. Otherwise copy past data. Also copy the values of bassparameter
                    ReDim data(5)
                    ' _pastData gets one extra row and one extra column compared with the imputed
                    ' data. Row 0 holds model parameters, rows 1 onward hold the data rows shifted
                    ' down by one, and the last column holds the market potential computed for
                    ' each period.
                    ReDim _pastData(mvVariables.OutData.GetUpperBound(0) + 1, mvVariables.OutData.GetUpperBound(1) + 1)

                    For i = 0 To mvVariables.OutData.GetUpperBound(0) ' we go through a loop setting up the pastData array.

                        If i = 0 Then
                            ' The first data row takes the market potential straight from the
                            ' first parameter cell.
                            _pastData(i + 1, mvVariables.OutData.GetUpperBound(1) + 1) = mv.OutData(0, 0)

                        ElseIf i = 1 Then
                            ' The second row grows the previous potential by the growth rate from
                            ' the third parameter cell. For example, 1000 with a rate of 0.1 gives
                            ' 1100.
                            _pastData(i + 1, mvVariables.OutData.GetUpperBound(1) + 1) = _pastData(i, mvVariables.OutData.GetUpperBound(1) + 1) * (1 + mv.OutData(2, 0))
                        Else

                            ' From the third row on, the potential is also scaled by the ratio of
                            ' consecutive relative prices (column 2) raised to minus the
                            ' elasticity in the fourth parameter cell. For example,
                            ' 1100*1.1*(1.1/1.0)^-2 ≈ 1000, so a 10% price rise cancels the
                            ' growth.
                            _pastData(i + 1, mvVariables.OutData.GetUpperBound(1) + 1) = _pastData(i, mvVariables.OutData.GetUpperBound(1) + 1) * (1 + mv.OutData(2, 0)) * ((_pastData(i, 2) / _pastData(i - 1, 2)) ^ (-mv.OutData(3, 0)))
                        End If
                        ' The imputed data values are copied after the potential is computed; the
                        ' potential formula reads column 2 only from rows that earlier iterations
                        ' have already filled.
                        For j = 0 To mvVariables.OutData.GetUpperBound(1)
                            _pastData(i + 1, j) = mvVariables.OutData(i, j)
                        Next j
                    Next i
                    ' Row 0 carries the scalar parameters that the objective can read alongside
                    ' the data. Going by the order in the prompt, these are the growth rate, the
                    ' penetration, and then the last three parameter cells, each multiplied by
                    ' 100.
                    _pastData(0, 0) = mv.OutData(2, 0)
                    _pastData(0, 1) = mv.OutData(1, 0)
                    _pastData(0, 2) = mv.OutData(5, 0) * 100
                    _pastData(0, 3) = mv.OutData(4, 0) * 100
                    _pastData(0, 4) = mv.OutData(3, 0) * 100


                    ' Sets up a simplex for two unknowns: three vertices (state rows), each with
                    ' two coordinates, and the objective value of each vertex in func.
                    ReDim state(2, 1)
                    ReDim func(2)
                    ReDim p(1)
                    ReDim q(1)
                    ReDim pvals(1, 1)
                    pvals(0, 0) = 0
                    pvals(0, 1) = 0
                    pvals(1, 0) = 0
                    pvals(1, 1) = 0

                    rndseed = 0
                    rnd = New System.Random(rndseed)

                    ' Each vertex is drawn uniformly from [0,1) in both coordinates. q and L keep
                    ' the lowest-scoring vertex, which serves as the starting best point passed to
                    ' the optimizer.
                    For tryy = 0 To 2
                        state(tryy, 0) = rnd.NextDouble
                        p(0) = state(tryy, 0)

                        state(tryy, 1) = rnd.NextDouble
                        p(1) = state(tryy, 1)

                        func(tryy) = GBassSum(p, _pastData, pvals)
                        If tryy = 0 Then
                            ' CopyTo is used rather than assignment because p is overwritten on
                            ' the next pass; assigning p to q would make both names refer to the
                            ' same array.
                            p.CopyTo(q, 0)
                            L = func(0)
                        ElseIf func(tryy) < L Then
                            p.CopyTo(q, 0)
                            L = func(tryy)
                        End If
                    Next tryy

                    rtol = 0
                    tol = 1.0E-40

                    MaxTries = 2000
                    MoreTries = False

                    ' Restart loop. Each pass runs one annealed simplex search. A result is
                    ' accepted when itmax is still above zero after the call and both coefficients
                    ' lie strictly inside (0,1). Otherwise the simplex is re-drawn at random and
                    ' the weight is raised. The loop also ends once MaxTries, counted down from
                    ' 2000, reaches zero.
                    Do
                        ' itmax is reset before every call because the loop tests its value after
                        ' the optimizer returns.
                        itmax = 5000 ' depends on dimensionality, areas of flat hyper-planes near a minimum, etc.


                        MaxTries = MaxTries - 1
                        ameba.amebsa(AddressOf GBassSum, _pastData, pvals, 2, state, func, q, L, itmax, tol, rtol, 1000)

                        If MaxTries <= 0 Then MoreTries = True 'Not converged!!!
                        If itmax > 0 And q(0) > 0 And q(0) < 1 And q(1) > 0 And q(1) < 1 Then
                            MoreTries = True ' Converged!!!
                        Else
                            ' The restart draws three fresh vertices and resets L and q to the
                            ' best of them, so each attempt starts only from new random points.
                            For tryy = 0 To 2
                                state(tryy, 0) = rnd.NextDouble
                                state(tryy, 1) = rnd.NextDouble
                                p(0) = state(tryy, 0)
                                p(1) = state(tryy, 1)
                                func(tryy) = GBassSum(p, _pastData, pvals)
                                If tryy = 0 Or func(tryy) < L Then
                                    L = func(tryy)
                                    q(0) = state(tryy, 0)
                                    q(1) = state(tryy, 1)
                                End If
                            Next tryy
                            _consWeight += 10
                            _consWeight *= 1.1
                        End If

                    Loop Until MoreTries

                    ' The two fitted coefficients are taken from the best point that the last
                    ' attempt left in q.
                    m = q(0)
                    n1 = q(1)

                    Trace.WriteLine("    Get Past Data for BASS Model. " & Now.ToString("H:mm:ss:ffff"))
                    Trace.Flush()

                Else


                    '************************BASS Model Parameters**************************************

                    ppstring = "Please select Cell Range for Bass Parameters." + vbCrLf + vbCrLf + "The cells should contain Market Potential, Market Penetration and Market Growth Rate."
                    'Next, check to see if we already have a BASS Parameters cell range, 

                    If bFirstPass Then
                        obj = xlApp.InputBox(ppstring, "BASS Analysis", Reflection.Missing.Value, Reflection.Missing.Value, Reflection.Missing.Value, InstallInfo.GetPath(False) & "Dolphin.chm", default_value, 8)
                    Else
                        _rngBassParameters = oBassWS.Cells.Find("Bass Parameters Cell Range").Offset(0, 1)
                        obj = xlApp.InputBox(ppstring, "BASS Analysis", _rngBassParameters.Value, Reflection.Missing.Value, Reflection.Missing.Value, InstallInfo.GetPath(False) & "Dolphin.chm", default_value, 8)

                    End If

                    If TypeOf (obj) Is Excel.Range Then
                        If Not IsNothing(obj) Then

                            BASSPref.BASSParametersRange = "''" & obj.Worksheet.Name & "'!" & obj.Address.ToString

                            _rngBassParameters = obj
                            Trace.WriteLine("    Selected Bass Parameters Cell Range " & Now.ToString("H:mm:ss:ffff"))
                            Trace.Flush()

                        Else
                            Exit Sub
                        End If
                    ElseIf obj = False Then
                        Exit Sub
                    End If


                    Trace.WriteLine("    Get BASS Parameters. " & Now.ToString("H:mm:ss:ffff"))
                    Trace.Flush()

                    '************************Bass  Parameters Ends Here******************************************************

                    '************************Past Data Starts here***********************************************************
                    ppstring = "Please select Cell Range for Past Data." & vbCrLf & vbCrLf & "The first two columns should contain Adoptions and Cumulated Adoptions per period."
                    'Next, check to see if we already have a Past Data cell range, 


                    If bFirstPass Then
                        obj = xlApp.InputBox(ppstring, "BASS Analysis", Reflection.Missing.Value, Reflection.Missing.Value, Reflection.Missing.Value, InstallInfo.GetPath(False) & "Dolphin.chm", default_value, 8)
                    Else
                        _rngBassPastData = oBassWS.Cells.Find("Bass Past Data Cell Range").Offset(0, 1)
                        obj = xlApp.InputBox(ppstring, "BASS Analysis", _rngBassPastData.Value, Reflection.Missing.Value, Reflection.Missing.Value, InstallInfo.GetPath(False) & "Dolphin.chm", default_value, 8)

                    End If

                    If TypeOf (obj) Is Excel.Range Then
                        If Not IsNothing(obj) Then

                            BASSPref.BASSPastDataRange = "''" & obj.Worksheet.Name & "'!" & obj.Address.ToString

                            _rngBassPastData = obj
                            Trace.WriteLine("    Selected Bass Parameters Cell Range " & Now.ToString("H:mm:ss:ffff"))
                            Trace.Flush()
                        Else
                            Exit Sub
                        End If
                    ElseIf obj = False Then
                        Exit Sub
                    End If


                    ''*************************************************************************************************

                    ameba = New Amebsa

                    mvVariables = New MissingValues

                    If Not mvVariables.ImputeMissingValues(xlApp.ActiveWorkbook, _rngBassPastData, MissingValues.enLabelsAvailability.LabelsInRows, MissingValues.enModel.CrossSection) Then Exit Sub
                    If Not mv.ImputeMissingValues(xlApp.ActiveWorkbook, _rngBassParameters, MissingValues.enLabelsAvailability.LabelsInRows, MissingValues.enModel.CrossSection) Then Exit Sub

                    ' Same layout as the generalized branch, except that with two data columns the
                    ' potential column is index 2.
                    ReDim _pastData(mvVariables.OutData.GetUpperBound(0) + 1, mvVariables.OutData.GetUpperBound(1) + 1)

                    For i = 0 To mvVariables.OutData.GetUpperBound(0) ' we go through a loop setting up the pastData array.

                        If i = 0 Then
                            _pastData(i + 1, mvVariables.OutData.GetUpperBound(1) + 1) = mv.OutData(0, 0)

                        Else

                            ' The potential grows geometrically from row to row. For example, a
                            ' potential of 1000 and a rate of 0.05 give 1000, 1050, 1102.5 across
                            ' the first three data rows.
                            _pastData(i + 1, mvVariables.OutData.GetUpperBound(1) + 1) = _pastData(i, 2) * (1 + mv.OutData(2, 0))
                        End If
                        For j = 0 To mvVariables.OutData.GetUpperBound(1)
                            _pastData(i + 1, j) = mvVariables.OutData(i, j)
                        Next j
                    Next i

                    ReDim state(2, 1)
                    ReDim func(2)
                    ReDim p(1)
                    ReDim q(1)
                    ReDim pvals(1, 1)
                    pvals(0, 0) = 0
                    pvals(0, 1) = 0
                    pvals(1, 0) = 0
                    pvals(1, 1) = 0

                    rndseed = 0
                    rnd = New System.Random(rndseed)
                    ' In this branch row 0 carries only the penetration, in column 1; the other
                    ' row-0 cells keep their default of zero.
                    _pastData(0, 1) = mv.OutData(1, 0)

                    For tryy = 0 To 2
                        state(tryy, 0) = rnd.NextDouble
                        p(0) = state(tryy, 0)
                        state(tryy, 1) = rnd.NextDouble
                        p(1) = state(tryy, 1)
                        func(tryy) = BassSum(p, _pastData, pvals)
                        If tryy = 0 Then
                            p.CopyTo(q, 0)
                            L = func(0)
                        ElseIf func(tryy) < L Then
                            p.CopyTo(q, 0)
                            L = func(tryy)
                        End If
                    Next tryy

                    ' Tolerance values for this branch. The call below passes ftol, which is 0, in
                    ' the position where the generalized branch passes rtol.
                    rtol = 0.01
                    itmax = 2000
                    ftol = 0
                    tol = 1.0E-40
                    MaxTries = 2000
                    MoreTries = False

                    Do
                        itmax = 5000 ' depends on dimensionality, areas of flat hyper-planes near a minimum, etc.


                        MaxTries = MaxTries - 1
                        ameba.amebsa(AddressOf BassSum, _pastData, pvals, 2, state, func, q, L, itmax, tol, ftol, 1000)

                        If MaxTries <= 0 Then MoreTries = True 'Not converged!!!
                        If itmax > 0 And q(0) > 0 And q(0) < 1 And q(1) > 0 And q(1) < 1 Then
                            MoreTries = True ' Converged!!!
                        Else
                            For tryy = 0 To 2
                                state(tryy, 0) = rnd.NextDouble
                                state(tryy, 1) = rnd.NextDouble
                                p(0) = state(tryy, 0)
                                p(1) = state(tryy, 1)
                                func(tryy) = BassSum(p, _pastData, pvals)
                                If tryy = 0 Or func(tryy) < L Then
                                    L = func(tryy)
                                    q(0) = state(tryy, 0)
                                    q(1) = state(tryy, 1)
                                End If
                            Next tryy
                            _consWeight += 10
                            _consWeight *= 1.1
                        End If

                    Loop Until MoreTries

                    m = q(0)
                    n1 = q(1)


                    '*****************************************************************    

                    bg = New BeGradOpt()
                    ReDim xx(1)
                    xx(0) = m
                    xx(1) = n1

                    ' Gradient refinement that starts from the simplex result in xx, with an
                    ' iteration budget of a fifth of itmax. Its result is read back from q, which
                    ' replaces m and n1.
                    bg.optimize(AddressOf BassSum, _pastData, pvals, 2, xx, func(0), q, L, itmax / 5, 1.0E-20, 0.01, 1.5, 0.000001)

                    m = q(0)
                    n1 = q(1)
                    Trace.WriteLine("    Get Past Data for BASS Model. " & Now.ToString("H:mm:ss:ffff"))
                    Trace.Flush()


                End If

                ' The output prompt comes after fitting, so cancelling here discards the estimates
                ' without writing anything.
                ppstring = "Please select Cell Range to copy the estimated Parameters." + vbCrLf + vbCrLf + "The Cells(4 rows) will contain Scenario, Market Potential (unchanged), and p and q Parameters."
                'Next, check to see if we already have a  cell range,            

                If bFirstPass Then
                    obj = xlApp.InputBox(ppstring, "BASS Analysis", Reflection.Missing.Value, Reflection.Missing.Value, Reflection.Missing.Value, InstallInfo.GetPath(False) & "Dolphin.chm", default_value, 8)
                Else
                    ' The stored forecasting address is read from the hidden sheet, and its
                    ' apostrophes are stripped so that GetRangeFromAddress receives a plain
                    ' Sheet!$A$1:$D$4 style address.
                    _rngForecast = oBassWS.Cells.Find("Forecasting Scenario Cell Range").Offset(0, 1)
                    rng = GetRangeFromAddress(oCurrentWb, _rngForecast.Value.Replace("'", ""))
                    ' Scans the first row of the stored forecasting range for the first empty
                    ' column. That column's rows 1 to 4 become the suggested output range; for
                    ' example, an empty column C gives Sheet!$C$1:$C$4.
                    For tryy = 1 To rng.Columns.Count
                        If IsNothing(rng.Item(1, tryy).value) Then
                            obj = "''" & rng.Worksheet.Name & "'!" & rng.Item(1, tryy).address.ToString & ":" & rng.Item(4, tryy).address.ToString
                            obj = GetRangeFromAddress(oCurrentWb, obj.Replace("'", ""))

                            bEntireForecastColumn = True
                            Exit For
                        End If
                    Next

                    ' When every column already has a value in its first row, the user is asked
                    ' again with no default; otherwise the empty column found above is preset as
                    ' the default address.
                    If Not bEntireForecastColumn Then
                        obj = applicationObject.InputBox(ppstring, "BASS Analysis", [Default]:=Nothing, [Type]:=8, HelpFile:=InstallInfo.GetPath(False) & "Dolphin.chm", HelpContextID:=default_value)
                    Else
                        obj = xlApp.InputBox(ppstring, Reflection.Missing.Value, obj.address, Reflection.Missing.Value, Reflection.Missing.Value, InstallInfo.GetPath(False) & "ME4XL.chm", default_value, 8)
                    End If

                End If

                If TypeOf (obj) Is Excel.Range Then
                    If Not IsNothing(obj) Then
                        Trace.WriteLine("    Copying Estimated parameters to BASS Template sheet. " & Now.ToString("H:mm:ss:ffff"))
                        Trace.Flush()


                        ' Values are written only when exactly one column is selected, into rows 1
                        ' to 4. A wider selection leaves the sheet unchanged, but the method still
                        ' continues to the steps below.
                        If obj.Columns.Count = 1 Then

                            SetCell(obj.Item(1, 1), "Estimated From Past Data", 10, False, False, 0, False, True, Excel.XlHAlign.xlHAlignCenter, Excel.XlHAlign.xlHAlignCenter, "General")

                            ' Row 2 gets the market potential unchanged from the first parameter
                            ' cell, and rows 3 and 4 get the two fitted coefficients.
                            SetCell(obj.Item(2, 1), mv.OutData(0, 0), 10, False, False, 0, False, True, Excel.XlHAlign.xlHAlignCenter, Excel.XlHAlign.xlHAlignCenter, "General")

                            SetCell(obj.Item(3, 1), m, 10, False, False, 0, False, True, Excel.XlHAlign.xlHAlignCenter, Excel.XlHAlign.xlHAlignCenter, "General")

                            SetCell(obj.Item(4, 1), n1, 10, False, False, 0, False, True, Excel.XlHAlign.xlHAlignCenter, Excel.XlHAlign.xlHAlignCenter, "General")

                        End If

                        Trace.WriteLine("    Copied Estimated  parameters to BASS Template sheet. " & Now.ToString("H:mm:ss:ffff"))
                        Trace.Flush()

                    Else

                        Exit Sub
                    End If

                ElseIf obj = False Then

                    Exit Sub
                End If


                ' Period counts are taken from the row counts of the selected ranges and stored in
                ' class fields for later steps.
                _iPastPeriods = _rngBassPastData.Rows.Count
                _iForecastPeriods = _rngForecast.Rows.Count

                If _bDiagnosticWb Then
                    ' The diagnostic workbook is built from the final coefficients and the same
                    ' _pastData array that the fit used, row 0 parameters included.
                    CreateDiagnosticWorkbook(m, n1, _pastData)

                End If

            End If

        Catch ex
            Trace.WriteLine("    Exception in BASSAnalogy::RunAnalogy:")
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
            ' Any exception in the method ends up here: it is written to the trace log and shown
            ' to the user, and it is not rethrown.
            Windows.Forms.MessageBox.Show(ex.Message, "RunAnalysis", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs on every exit, including the Exit Sub paths and the Catch block, so Excel never
            ' stays with screen updating switched off.
            xlApp.ScreenUpdating = True
        End Try


    End Sub

End Class
