#If Not Conjoint Then
Imports System.Diagnostics
Imports System.Math
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Imports PLS_Interop.PLSConstants

#End If

Partial Public Class MNLAnalysis

#If Not Conjoint Then

    ''' <summary>
    ''' Builds the output workbook: a Diagnosis sheet, one sheet per retained segment, a sample
    ''' detail sheet and, with several segments and observations, a Segment Membership sheet. It
    ''' also writes t-statistics into coeff.
    ''' </summary>
    Private Sub CreateAnalysisWbk(ByVal nVars As Integer, ByVal nAlts As Integer, ByVal nCustE As Integer, _
                    ByVal nObsE As Integer, ByVal nObsH As Integer, _
                    ByVal nMaxSegs As Integer, ByVal nUserSegs As Integer, _
                    ByVal nPredSample As Integer, _
                    ByVal nRecSegs As Integer, _
                    ByRef alChoice As ArrayList, _
                    ByRef varavgs(,) As Double, ByRef varavgSeg(,) As Double, _
                    ByRef confusion(,,) As Integer, ByRef coeff(,,) As Double, ByRef elast(,,,) As Double, _
                    ByRef est(,,,) As Double, ByRef criterion(,) As Double)
        '------------------
        ' variables for source
        ' indices
        Dim k As Integer
        Dim i, j, h, v As Integer
        Dim dMax As Double
        Dim nStartAltRow, nColCorrection, gSegStartRow As Integer

        ' ----------------------------------------------
        ' Create Excel output workbook, select first sheet, rename, format
        Try
            _wbAnalysis = xlApp.Workbooks.Add
        Catch ex As Exception
            Trace.WriteLine("    Failed adding workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
        End Try
        Trace.WriteLine("    Added workbook " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        ' Select first worksheet
        For k = _wbAnalysis.Worksheets.Count To 2 Step -1
            ' Deleting from the last index down keeps the remaining indices valid and leaves only
            ' the first sheet.
            _wbAnalysis.Worksheets(k).Delete
        Next k
        _wksAnalysis = _wbAnalysis.Sheets(1)
        Trace.WriteLine("    Found worksheet for Analaysis " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        _wksAnalysis.Name = "Diagnosis"
        Trace.WriteLine("    Modified worksheet for Analaysis " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        ' ****************************************************
        ' Format column width to sensible size
        _wksAnalysis.Columns("A:A").ColumnWidth = 2
        _wksAnalysis.Columns("B:B").ColumnWidth = 20

        ' ****************************************************

        ' Get first row for output table
        Dim nRow As Integer = 2

        ' ----------------------------------------------
        ' Create table for variable averages over the whole customer base
        'UTILS

        Dim sgname, sgdesc As String
        sgname = "Variable Averages"
        sgdesc = "Averages of independent variables for each alternative.  " & _
            "Alternative-specific constants, if added, are set to zero by definition."
        Utils.FormatGrid(_wksAnalysis, nRow, 2, nAlts, nVars, sgname, sgdesc, _
            0, "Alternatives", "Variables")

        _wksAnalysis.Range(_wksAnalysis.Cells(nRow + 2, 3), _
        _wksAnalysis.Cells(nRow + 2 + nAlts, 2 + nVars)).NumberFormat = "0.000"

        For k = 0 To nAlts - 1
            _wksAnalysis.Cells(nRow + 3 + k, 2).Value = _sAlternatives(k)
        Next k
        For k = 0 To nVars - 1
            _wksAnalysis.Columns(k + 3).ColumnWidth = 10
            _wksAnalysis.Cells(nRow + 2, 3 + k).Value = _sVariables(k)
            For j = 0 To nAlts - 1
                ' varavgs is indexed (variable, alternative) and is written transposed,
                ' alternatives in rows.
                _wksAnalysis.Cells(nRow + 3 + j, 3 + k).Value = varavgs(k, j)
            Next j
        Next k
        ' increment current row tracker
        nRow = nRow + 5 + nAlts

        ' ----------------------------------------------
        ' Create table for variable averages over the chosen alternatives
        'UTILS
        sgname = "Variable Averages for Chosen Alternatives"
        sgdesc = "Averages of independent variables for each alternative where " & _
            "that alternative was the chosen alternative.  Alternative-specific " & _
            "constants, if added, are " & _
            "set to zero by definition."
        Utils.FormatGrid(_wksAnalysis, nRow, 2, nAlts, nVars, sgname, sgdesc, _
            0, "Alternatives", "Variables")
        _wksAnalysis.Range(_wksAnalysis.Cells(nRow + 2, 3), _
        _wksAnalysis.Cells(nRow + 2 + nAlts, 2 + nVars)).NumberFormat = "0.000"
        ' add averages of chosen alternatives
        '   Format full datablock first
        Dim objGrid As Object
        objGrid = _wksAnalysis.Range(_wksAnalysis.Cells(nRow + 3, 3), _
            _wksAnalysis.Cells(nRow + 2 + nAlts, 2 + nVars))
        objGrid.NumberFormat = "0.000"
        ' Assigning a 2-D array to a range maps the first index to rows. varavgSeg must therefore
        ' be indexed (alternative, variable), the transpose of varavgs used in the first table.
        objGrid.Value = varavgSeg
        For k = 0 To nAlts - 1
            _wksAnalysis.Cells(nRow + 3 + k, 2).Value = _sAlternatives(k)
        Next k
        objGrid = _wksAnalysis.Range(_wksAnalysis.Cells(nRow + 2, 3), _
            _wksAnalysis.Cells(nRow + 2, 2 + nVars))
        ' A 1-D array assigned to a one-row range fills across the columns.
        objGrid.Value = _sVariables

        ' increment current row tracker
        nRow = nRow + 5 + nAlts

        ' keep the summary sheet for the segment sizes written at the end
        Dim wksDiag As Object = _wksAnalysis

        ' ----------------------------------------------
        ' Create table for segment sizes

        If nUserSegs > 1 Then
            Trace.WriteLine("    Creating Segment Size grid on first sheet " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
            'UTILS
            Utils.FormatGrid(wksDiag, nRow, 2, nUserSegs, 2, "Segment Sizes", _
                "Absolute and relative sizes of the segments (latent classes).", _
                0, "Sizes", "Segments")
            ' The counts for this grid are only known after the membership loop, so its first data
            ' row is kept for the writes at the end. Both places require nUserSegs > 1.
            gSegStartRow = nRow + 3

            _wksAnalysis.Cells(nRow + 2, 3).Value = "Segment Size"
            _wksAnalysis.Cells(nRow + 2, 4).Value = "Relative Size"

            For k = 0 To nUserSegs - 1
                If nUserSegs > 1 Then
                    _wksAnalysis.Cells(nRow + 3 + k, 2).Value = "Segment " & k + 1
                Else
                    _wksAnalysis.Cells(nRow + 3 + k, 2).Value = "Segment"
                End If
                _wksAnalysis.Cells(nRow + 3 + k, 4).NumberFormat = "0.0%"
            Next k

            ' increment current row tracker
            nRow = nRow + 5 + nUserSegs
        End If

        ' ----------------------------------------------
        ' Create table for criterion to choose number of segments
        ' only if multi-segment is provided for
        If nMaxSegs > 1 Then
            Trace.WriteLine("    Creating criterion grid on first sheet " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
            'UTILS
            Utils.FormatGrid(_wksAnalysis, nRow, 2, nMaxSegs, 5, "Latent Class Diagnostics", _
                "Information criterion for different segment solutions, " & _
                "indicating the solution recommended and solution retained by the user.", _
                0, "Segment", "Diagnostic")

            _wksAnalysis.Cells(nRow + 2, 3).Value = "AIC"
            _wksAnalysis.Cells(nRow + 2, 4).Value = "BIC"
            _wksAnalysis.Cells(nRow + 2, 5).Value = "CAIC"
            _wksAnalysis.Cells(nRow + 2, 6).Value = "Suggested"
            _wksAnalysis.Cells(nRow + 2, 7).Value = "Retained"

            For k = 0 To nMaxSegs - 1
                If nMaxSegs > 1 Then
                    _wksAnalysis.Cells(nRow + 3 + k, 2).Value = "Segment " & (k + 1)
                Else
                    _wksAnalysis.Cells(nRow + 3 + k, 2).Value = "Segment"
                End If
                For j = 0 To 2
                    _wksAnalysis.Cells(nRow + 3 + k, 3 + j).Value = criterion(k, j)
                    ' nRecSegs and nUserSegs are 1-based segment counts, so row k stands for the
                    ' (k+1)-segment solution.
                    If k = nRecSegs - 1 Then
                        _wksAnalysis.Cells(nRow + 3 + k, 6).Value = "*"
                        _wksAnalysis.Cells(nRow + 3 + k, 6).HorizontalAlignment = XlHAlign.xlHAlignCenter
                    End If
                    If k = nUserSegs - 1 Then
                        _wksAnalysis.Cells(nRow + 3 + k, 7).Value = "*"
                        _wksAnalysis.Cells(nRow + 3 + k, 7).HorizontalAlignment = XlHAlign.xlHAlignCenter
                    End If
                Next j
            Next k

            ' increment current row tracker
            nRow = nRow + 5 + nMaxSegs
        End If

        ' ----------------------------------------------
        ' Confusion matrix
        Trace.WriteLine("    Creating COnfusion Matrix " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        Dim sMode As String = "Confusion Matrix on Estimation Sample"
        ' Either Holdout or LastCase switches every table title and description to the hold-out
        ' sample.
        If SelMNLPref.Holdout = 1 Or SelMNLPref.LastCase = 1 Then
            sMode = "Confusion Matrix on Hold-out Sample"
        End If
        'UTILS
        Utils.FormatGrid(_wksAnalysis, nRow, 2, nAlts, nAlts, sMode, _
            "Comparison of observed choices and predicted choices " & _
            "(based on MNL analysis).", 2, "Predicted Choice", "Observed")
        ' The two explanation rows take nRow+2 and nRow+3. Alternative headers therefore go on
        ' nRow+4 and counts start at nRow+5.
        _wksAnalysis.Cells(nRow + 2, 2).Value = "High values in the diagonal of the confusion " & _
            "matrix (in bold), compared to the non-diagonal values, " & _
            "indicate high convergence between observations and predictions."

        If SelMNLPref.Holdout = 1 Or SelMNLPref.LastCase = 1 Then
            _wksAnalysis.Cells(nRow + 3, 2).Value = "Analysis has been performed on the prediction " & _
                "dataset, and measures the goodness-of-fit of the model."
        Else
            _wksAnalysis.Cells(nRow + 3, 2).Value = "Analysis has been performed on the estimation " & _
                "dataset, and measures the goodness-of-fit of the model."
        End If
        'loop trough alternatives in this segment, this is the actual value of the segment
        For k = 0 To nAlts - 1
            _wksAnalysis.Cells(nRow + 5 + k, 2).Value = _sAlternatives(k)
            _wksAnalysis.Cells(nRow + 4, 3 + k).Value = _sAlternatives(k)
            _wksAnalysis.Cells(nRow + 5 + k, 3 + k).Font.Bold = True
            For j = 0 To nAlts - 1
                ' Only the first slice of confusion is written. Its second index selects the
                ' column and its third the row, and the diagonal is bolded above.
                _wksAnalysis.Cells(nRow + 5 + j, 3 + k).Value = confusion(0, k, j)
            Next j
        Next k

        ' ----------------------------------------------
        ' Output creator
        ' Create one sheet for each segment, output results for that segment

        For k = 0 To nUserSegs - 1
            ' loop through estimation and hold-out sample
            '--------------------------------------------
            ' Create segment summary sheet, select it
            Trace.WriteLine("    Adding sheet for segment " & k)
            Trace.Flush()
            ' Adding after the current sheet keeps the order Diagnosis, segment sheets, sample
            ' sheet, Segment Membership.
            _wksAnalysis = _wbAnalysis.Sheets.Add(, _wksAnalysis)
            If nUserSegs > 1 Then
                _wksAnalysis.Name = "Segment " & k + 1
            Else
                _wksAnalysis.Name = "Segment"
            End If

            ' Format column width to sensible size
            _wksAnalysis.Columns("A:A").ColumnWidth = 2
            _wksAnalysis.Columns("B:B").ColumnWidth = 20

            ' ----------------------------------------------
            ' create a table for each segment where the overall segment data is displayed
            'UTILS
            nRow = 2
            sgname = "Coefficient Estimates [segment " & k + 1 & "]"
            If SelMNLPref.bGenerateConst = True Then
                ' nStartAltRow counts coefficient rows including the Baseline row. With constants
                ' there are nVars variables, nAlts-1 constants and Baseline: nVars=3 and nAlts=4
                ' gives 7 rows. Without constants there are nVars rows plus Baseline.
                nStartAltRow = nVars + nAlts
            Else
                nStartAltRow = nVars + 1
            End If

            Utils.FormatGrid(_wksAnalysis, nRow, 2, nStartAltRow, 3, sgname, _
"Coefficient estimates of the Choice model.  Coefficients in bold are statistically significant.", _
0, "Coefficient estimates", "Variables")

            _wksAnalysis.Cells(nRow + 2, 3).Value = "Coefficient estimates"
            _wksAnalysis.Cells(nRow + 2, 4).Value = "Standard deviation"
            _wksAnalysis.Cells(nRow + 2, 5).Value = "t-statistic"

            For i = 0 To nVars - 1
                ' The t-statistic is stored back into coeff(k, i, 2), and coeff is ByRef, so the
                ' caller's array changes. A zero standard deviation gives Infinity or NaN in
                ' Double division, not an exception.
                coeff(k, i, 2) = coeff(k, i, 0) / coeff(k, i, 1)
                _wksAnalysis.Cells(nRow + 3 + i, 2).Value = _sVariables(i)
                For h = 0 To 2
                    _wksAnalysis.Cells(nRow + 3 + i, 3 + h).Value = coeff(k, i, h)
                Next h

                ' make bold if significant
                If coeff(k, i, 2) > 1.95996 Then
                    _wksAnalysis.Cells(nRow + i + 3, 3).Font.ColorIndex = 10
                    _wksAnalysis.Cells(nRow + i + 3, 3).Font.Bold = True
                ElseIf coeff(k, i, 2) < -1.95996 Then
                    _wksAnalysis.Cells(nRow + i + 3, 3).Font.ColorIndex = 3
                    _wksAnalysis.Cells(nRow + i + 3, 3).Font.Bold = True
                End If
            Next i
            If SelMNLPref.bGenerateConst = True Then
                ' One constant per alternative except the baseline, so indices run nVars ..
                ' nVars+nAlts-2 and rows follow directly after the variables.
                For i = nVars To nVars + nAlts - 2
                    coeff(k, i, 2) = coeff(k, i, 0) / coeff(k, i, 1)
                    _wksAnalysis.Cells(nRow + 3 + i, 2).Value = "Const-" & i - nVars + 1
                    For h = 0 To 2
                        _wksAnalysis.Cells(nRow + 3 + i, 3 + h).Value = coeff(k, i, h)
                    Next
                Next
            End If
            ' Add row for baseline alternative
            _wksAnalysis.Cells(nRow + 2 + nStartAltRow, 2).Value = "Baseline"
            ' The baseline has no estimate of its own, so only the deviation and t-statistic
            ' columns get a marker.
            _wksAnalysis.Cells(nRow + 2 + nStartAltRow, 4).Value = "n/a"
            _wksAnalysis.Cells(nRow + 2 + nStartAltRow, 5).Value = "n/a"

            ' increment current row tracker
            nRow = nRow + nStartAltRow + 5

            ' ----------------------------------------------
            ' create a table for each segment where the overall segment data is displayed
            '   Create one table for each variable
            'UTILS
            sgname = "Elasticities [segment " & k + 1 & "]"
            Trace.WriteLine("    Writing elasticities for segment " & sgname)
            Trace.Flush()
            sgdesc = "Elasticities of coefficients."
            ' The elasticity title grid is placed two rows above nRow. Each per-variable subgrid
            ' then takes a header row, nAlts rows and one spacer.
            nRow = nRow + 2

            ' Elasticities are written only for estimation-sample runs, when neither Holdout nor
            ' LastCase is set.
            If SelMNLPref.LastCase = 0 And SelMNLPref.Holdout = 0 Then
                Utils.FormatGrid(_wksAnalysis, nRow - 2, 2, nAlts, nAlts, sgname, sgdesc, 0, _
                    "a", "b")

                For v = 0 To nVars - 1
                    Trace.WriteLine("        Writing elasticities for variable " & v)
                    Trace.Flush()
                    sgname = "Elasticities of " & _sVariables(v)
                    'UTILS
                    Utils.FormatSubGrid(_wksAnalysis, nRow, 2, nAlts, nAlts, sgname)
                    For i = 0 To nAlts - 1
                        _wksAnalysis.Cells(nRow + i + 1, 2).Value = _sAlternatives(i)
                        _wksAnalysis.Cells(nRow, 3 + i).Value = _sAlternatives(i)
                        For h = 0 To nAlts - 1
                            ' elast(k, v, i, h): row alternative i, column alternative h, for
                            ' segment k and variable v.
                            _wksAnalysis.Cells(nRow + 1 + i, 3 + h).Value = elast(k, v, i, h)
                        Next h
                    Next i
                    nRow = nRow + nAlts + 2
                Next v
            End If
        Next k

        ' ----------------------------------------------
        ' Create sheet for estimation or holdout as selected
        Trace.WriteLine("    Creating Estimation Worksheet.  ")
        Trace.Flush()
        _wksAnalysis = _wbAnalysis.Sheets.Add(, _wksAnalysis)
        If SelMNLPref.Holdout = 1 Or SelMNLPref.LastCase = 1 Then
            _wksAnalysis.Name = "Hold-out"
        Else

            _wksAnalysis.Name = "Estimation"
        End If
        ' Format column width to sensible size
        _wksAnalysis.Columns("A:A").ColumnWidth = 2
        _wksAnalysis.Columns("B:B").ColumnWidth = 20

        ' Get first row for output table
        nRow = 2
        Dim nCol As Integer

        ' ----------------------------------------------
        ' Create one table for estimation sample and one table for hold-out sample
        'Determine base column appropriately depending on which sheet we are on:
        '   base column = 3 for alternative, +nAlts for segments +nUserSegs for segment size
        nCol = 3 * nAlts
        If nUserSegs > 1 Then
            nCol = nCol + nUserSegs + 1
        End If

        Dim nFirst, nStep, nLast, nRowOff As Integer
        ' in reversed order means starting at the last variable and end with the other, subtract nObsE-1 to determine first row correctly
        If SelMNLPref.LastCase = "1" Then
            nFirst = nObsE - 1
            nStep = 1
            nLast = 1 - nObsE
        Else
            nFirst = 0
            nStep = nObsE
            nLast = 0
        End If

        Dim sDesc, sName As String
        sDesc = "Choice probabilities, predicted and observed choices, " & _
            "segment membership probabilities and predicted segment for the " & _
            "sample used to estimate the model."
        sName = "Estimation Sample Details"

        If SelMNLPref.Holdout = 1 Or SelMNLPref.LastCase = 1 Then
            sDesc = "Choice probabilities, predicted and observed choices, " & _
            "segment membership probabilities and predicted segment for the " & _
            "hold-out sample."
            sName = "Hold-out Sample Details"

        End If
        ' Format grid
        'UTILS
        Utils.FormatGrid(_wksAnalysis, nRow, 2, nPredSample * nStep, _
            nCol, sName, sDesc, 0, "Choice probabilities", "Respondents")

        ' add headings for table
        nRow = nRow + 2
        ' add formats

        With _wksAnalysis
            ' Fixed rows 5 .. 4 + nStep*nPredSample assume the table starts at row 2, with data
            ' beginning at nRow+1 after nRow became 4.
            .Range(.Cells(5, 3), _
            .Cells(4 + nStep * nPredSample, 2 + nAlts)).NumberFormat = "0.000"

            ' highlight choices used for holdouts
            .Range(.Cells(5, 3 + nAlts), _
            .Cells(4 + nStep * nPredSample, 2 + nAlts * 2)).Interior.ColorIndex = 36
        End With


        ' Create table here for segment membership probabilities
        ' add choice probabilities for each person, each observation first for estimation, then for holdout sample
        ' get first row to start
        ' create row determines the data rows where to write in,
        ' the outer loop is over persons
        Trace.WriteLine("        Writing out prediction sample ")
        Trace.Flush()
        For i = 0 To nPredSample - 1
            ' write segment membership data by person
            ' get max probability and corresponding choice, we are filling this variables in the for
            '    loop below to identify the one that won
            For j = nFirst To nObsE - 1
                ' initialize the estimated choice and the max estimated probability
                h = 0
                ' Strict > below means ties keep the lower-index alternative.
                dMax = est(0, 0, i, j)

                ' write out with row and column shift
                If nObsE > 1 Then
                    ' Prediction-sample respondent i is read from record i + nCustE - nPredSample,
                    ' so the rows shown are the last nPredSample of the nCustE records. Field 0 of
                    ' that respondent's first alChoice entry supplies the label.
                    _wksAnalysis.Cells(nRow + i * nStep + j + 1 + nLast, 2).Value = alChoice(((i + nCustE - nPredSample) * nObsE) * _iAlternatives)(0) & " / Obs " & j + 1
                Else
                    _wksAnalysis.Cells(nRow + i * nStep + j + 1 + nLast, 2).Value = alChoice(((i + nCustE - nPredSample) * nObsE) * _iAlternatives)(0)
                End If
                For k = 0 To nAlts - 1
                    ' choice assignment if greater than the one previous estimate
                    _wksAnalysis.Cells(nRow + i * nStep + j + 1 + nLast, 3 + k).Value = est(0, k, i, j)
                    If est(0, k, i, j) > dMax Then
                        h = k
                        dMax = est(0, k, i, j)
                    End If
                Next k

                ' Column of alChoice that holds the observed choice: 1, plus one if
                ' _bCasesAvailable, plus one if nAlts > 2. For example, cases with three
                ' alternatives read column 3.
                If _bCasesAvailable And nAlts > 2 Then
                    nColCorrection = 3
                ElseIf _bCasesAvailable Or nAlts > 2 Then
                    nColCorrection = 2
                Else
                    nColCorrection = 1
                End If

                For k = 0 To nAlts - 1
                    If k = h Then
                        ' The predicted choice is written as a 1/0 indicator per alternative.
                        _wksAnalysis.Cells(nRow + i * nStep + j + 1 + nLast, 3 + k + nAlts).Value = 1
                    Else
                        _wksAnalysis.Cells(nRow + i * nStep + j + 1 + nLast, 3 + k + nAlts).Value = 0
                    End If
                    ' With more than two alternatives, each alternative's own alChoice entry gives
                    ' its observed flag. With two, only the first alternative's entry is read, and
                    ' the second is written as its complement ("0" becomes "1"). These observed
                    ' values are written as strings, while the predicted flags are numbers.
                    If nAlts > 2 Then
                        _wksAnalysis.Cells(nRow + i * nStep + j + 1 + nLast, _
                        3 + k + 2 * nAlts).Value = alChoice(((i + nCustE - nPredSample) * nObsE + j) * nAlts + k)(nColCorrection)
                    ElseIf k = 0 Then
                        _wksAnalysis.Cells(nRow + i * nStep + j + 1 + nLast, _
                        3 + k + 2 * nAlts).Value = alChoice((((i + nCustE - nPredSample) * nObsE + j) * nAlts))(nColCorrection)
                    Else
                        If alChoice(((i + nCustE - nPredSample) * nObsE + j) * nAlts)(nColCorrection) = "0" Then
                            _wksAnalysis.Cells(nRow + i * nStep + j + 1 + nLast, 3 + k + 2 * nAlts).Value = "1"
                        Else
                            _wksAnalysis.Cells(nRow + i * nStep + j + 1 + nLast, 3 + k + 2 * nAlts).Value = "0"
                        End If
                    End If
                Next k

            Next j
        Next i


        ' ************************************
        ' sets both column names for estimation and hold-out sample
        Trace.WriteLine("        Writing alternative names.  ")
        Trace.Flush()
        'loop trough alternatives in this segment, this is the actual value of the segment
        For k = 0 To nAlts - 1
            ' Headers go on row nRow, above the data rows that start at nRow+1.
            _wksAnalysis.Cells(nRow, 3 + k).Value = _sAlternatives(k) & " probability"
            _wksAnalysis.Cells(nRow, 3 + k + nAlts).Value = "Predicted " & _sAlternatives(k)
            _wksAnalysis.Cells(nRow, 3 + k + 2 * nAlts).Value = "Observed " & _sAlternatives(k)
        Next k

        If nUserSegs > 1 Then
            Trace.WriteLine("     Creating global Segment Membership sheet ")
            Trace.Flush()
            ' ----------------------------------------------
            ' Create one sheet for all segment memberships
            Dim wks As Object = Nothing
            ' first row of the segment membership table
            Dim nReturnRow As Integer = 2

            ' inner loop is over segments, so generally this loop is writes segment memberships in columns
            If nObsE > 1 Then
                'add the sheet for the segment memberships
                wks = _wbAnalysis.Sheets.Add(, _wksAnalysis)
                wks.Name = "Segment Membership"

                ' Format column width to sensible size
                wks.Columns("A:A").ColumnWidth = 2
                wks.Columns("B:B").ColumnWidth = 20

                Dim sMemberDesc As String
                sMemberDesc = "Segment membership probabilities and " & _
                "predicted segment for the " & _
                "sample used to estimate the model."
                If SelMNLPref.Holdout = 1 Or SelMNLPref.LastCase = 1 Then
                    sMemberDesc = "Segment membership probabilities and " & _
                "predicted segment for the " & _
                "hold-out sample."
                End If

                'UTILS
                Utils.FormatGrid(wks, nReturnRow, 2, nPredSample, nUserSegs + 1, "Sample Segment Assignments", sMemberDesc, 0, _
                    "Choice probabilities", "Respondents")

                ' add headings for table
                nReturnRow = nReturnRow + 2
                For k = 0 To nUserSegs - 1
                    If nUserSegs > 1 Then
                        wks.Cells(nReturnRow, 3 + k).Value = "Segment " & k + 1 & " probability"
                    Else
                        wks.Cells(nReturnRow, 3 + k).Value = "Segment probability"
                    End If
                Next k
                wks.Cells(nReturnRow, 3 + nUserSegs).Value = "Predicted segment"

                nReturnRow = nReturnRow + 1
            End If

            ' Membership columns follow the three alternative blocks, starting at column 3 +
            ' 3*nAlts.
            _wksAnalysis.Range(_wksAnalysis.Cells(5, 3 + 3 * nAlts), _
            _wksAnalysis.Cells(4 + nStep * nPredSample, 2 + 3 * nAlts + nUserSegs)).Interior.ColorIndex = 36

            _wksAnalysis.Range(_wksAnalysis.Cells(5, 3 + 3 * nAlts), _
                    _wksAnalysis.Cells(4 + nStep * nPredSample, 2 + 3 * nAlts + nUserSegs)).NumberFormat = "0.000"

            ' ----------------------------------------------
            Dim nCount(nUserSegs) As Integer

            Trace.WriteLine("    Counting segment sizes.  ")
            Trace.Flush()
            For k = 0 To nUserSegs - 1
                nCount(k) = 0
                If nUserSegs > 1 Then
                    _wksAnalysis.Cells(nRow, 3 + k + 3 * nAlts).Value = "Segment " & k + 1 & " probability"
                Else
                    _wksAnalysis.Cells(nRow, 3 + k + 3 * nAlts).Value = "Segment probability"
                End If
            Next k
            _wksAnalysis.Cells(nRow, 3 + nUserSegs + 3 * nAlts).Value = "Predicted segment "

            ' add choice probabilities for each person, each observation first for estimation, then for holdout sample
            ' get first row to start
            ' create row determines the data rows where to write in,
            ' the outer loop is over persons, so nRow will parse through persons
            Dim dprobAlt(nUserSegs) As Double
            For i = 0 To nPredSample - 1
                ' initialize all values so that when we sum over segments in line 3, we start at zero
                For k = 0 To nUserSegs - 1
                    dprobAlt(k) = 0
                Next k
                ' the middle loop is over observations of the same person, so generally this loop writes singular observations in rows
                For j = 0 To nStep - 1
                    ' initialize chosen alternative as zero, and the max estimated probability to
                    ' the first estimated probability
                    h = 0
                    ' Segment membership probabilities sit in est after the alternatives. Segment
                    ' k is est(0, nAlts + k, i, j).
                    dMax = est(0, nAlts, i, j)

                    ' the inner loop is over segments, so generally this loop varies across columns
                    ' write segment membership by segment, segment name is set in the created segment workbook,
                    ' using the group alternative name (as set read from csv files), counter j corrects for row lag
                    ' and assignment loop configures which cell values get non-zero entries
                    ' for the alternative-added dimension set by the outer alternative loop
                    '    Use k+nAlts to correct for probability offset of nAlts-1 between
                    '    alternative probabilities and segment membership weights
                    For k = 0 To nUserSegs - 1
                        ' first aggregate the probabilities over all alternatives
                        dprobAlt(k) = dprobAlt(k) + est(0, k + nAlts, i, j)
                        _wksAnalysis.Cells(nRow + i * nStep + j + 1, 3 + k + 3 * nAlts).Value = est(0, k + nAlts, i, j)
                        If est(0, k + nAlts, i, j) > dMax Then
                            h = k
                            dMax = est(0, nAlts + k, i, j)
                        End If
                    Next k
                    ' write out last column for alternative segment assignment for MNL
                    _wksAnalysis.Cells(nRow + i * nStep + j + 1, 3 + 3 * nAlts + nUserSegs).Value = h + 1

                Next j

                ' write out last column for alternative segment assignment
                'write out in another sheet, we are not exactly sure that both segmentation and MNL are of the same dimensions any more
                If nObsE > 1 Then
                    ' wks exists only when nObsE > 1, the same condition that creates the Segment
                    ' Membership sheet.
                    wks.Cells(nReturnRow + i, 2).Value = alChoice(((i + nCustE - nPredSample) * nObsE) * _iAlternatives)(0)
                    h = 0
                    dMax = dprobAlt(k)

                    For k = 0 To nUserSegs - 1
                        ' Membership is summed over the nStep written observations and divided by nStep.
                        ' For example, 0.6, 0.8, 0.7 and 0.7 sum to 2.8, and 2.8 / 4 gives 0.7.
                        ' The predicted segment is the one with the largest sum.
                        wks.Cells(nReturnRow + i, 3 + k).Value = dprobAlt(k) / nStep
                        If dprobAlt(k) > dMax Then
                            h = k
                            dMax = dprobAlt(k)
                        End If
                    Next k

                    wks.Cells(nReturnRow + i, 3 + nUserSegs).Value = h + 1
                End If

                ' write out only once per person irrespective of number of observations per person
                ' because the assignment has to be defined by a chosen alt over all observations and not per observation
                nCount(h) += 1
            Next i

            '****************************************************
            ' Counting by segments
            Trace.WriteLine("    Outputting segment sizes ")
            Trace.Flush()
            ' Write the segment sizes by segment in the summary sheet (moved over full N  count)
            ' Write the percentages in the summary sheet
            For k = 0 To nUserSegs - 1
                ' Rows come from gSegStartRow on the Diagnosis sheet, kept in wksDiag because
                ' _wksAnalysis now points at a later sheet.
                wksDiag.Cells(gSegStartRow + k, 3).Value = nCount(k)
                ' Integer / Integer gives a Double in VB. Each respondent is counted once, so the
                ' relative sizes sum to 1 over the nPredSample respondents.
                wksDiag.Cells(gSegStartRow + k, 4).Value = nCount(k) / nPredSample
            Next k
        End If

        '****************************************************
        Trace.WriteLine("  Done writing MNL output ")
        Trace.Flush()

    End Sub
#End If

End Class
