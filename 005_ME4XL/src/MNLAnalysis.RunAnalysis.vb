' Drives one choice-based segmentation run inside Excel. It reads saved settings from a hidden
' worksheet of the active workbook, shows the options dialog, asks for a cell range and writes the
' selected rows to a temporary text data file. With TRACE defined, the System.Diagnostics.Trace
' calls stay compiled in and log each stage with a timestamp. The data file and fresh temporary
' log, choice and summary file names go to run_model once per requested run. The results from each
' run, together with per-alternative means, feed CreateAnalysisWbk. Options and counts live in
' class-level fields (SelMNLPref, _iCases, _iAlternatives and others) that later steps and the
' output builder read, so the steps must run in this order.
#Const TRACE = True
Imports System
Imports System.Data
Imports System.Diagnostics   ' for TRACE
Imports System.Math          ' for ABS function
Imports System.Text          ' for StringBuilder
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.IO

Imports MEXLgui
Imports Microsoft.Office.Core

Partial Public Class MNLAnalysis

#Region " Private Subs "

    ''' <summary>
    ''' The caller passes the Excel application as a plain Object, which is cast to
    ''' Excel.Application and also read late-bound for Hinstance and Hwnd. bDemo switches on the
    ''' data hash check before the model runs.
    ''' </summary>
    Public Sub RunAnalysis(ByVal applicationObject As Object, ByVal bDemo As Boolean)

        ' Purpose:     This function gets the users preferences for MNL Analysis Options, exports
        '              the choice data to a temporary data file and calls the run_model function.
        '              After the run_model function creates the MNL solution, creates a workbook with
        '              the analysis output.


        Dim bDisplayAlerts As Boolean = True
        ' Put all code in try block
        Try

            ' Set to True when the hidden settings sheet is absent. In that case no saved range
            ' can be offered, and a new hidden sheet must be created if the user asks to save.
            Dim bHasChoiceFile As Boolean = False
            Dim hiddenWkSht As Excel.Worksheet = Nothing
            Dim rngChoiceRange As Excel.Range = Nothing
            ' The four temporary file names start empty, so the cleanup after the dialog can call
            ' File.Exists on them without error even when the user cancels.
            Dim sChoiceFile As String = vbNullString
            Dim sTmpLogFile As String = vbNullString
            Dim sTmpDatFile As String = vbNullString
            Dim sSummaryFile As String = vbNullString
            ' These tolerance defaults are overwritten from the dialog's numeric boxes at the
            ' start of each run, before being passed to run_model.
            Dim dTRunTime As Double = 0.001
            Dim dTGrad As Double = 0.0001
            Dim dTPar As Double = 0.0001
            Dim dTObj As Double = 0.001

            Trace.WriteLine("    RunAnalysis:  Entered " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()

            ' xlApp and wbOrig are class-level fields, so the output builder works against the
            ' same application and source workbook.
            xlApp = CType(applicationObject, Excel.Application)
            bDisplayAlerts = xlApp.DisplayAlerts
            ' Excel prompts stay off while the procedure works; the saved setting in
            ' bDisplayAlerts is put back on the exit paths below.
            xlApp.DisplayAlerts = False

            ' connect to active workbook, EXL.ActiveWorkBook is the same object.
            wbOrig = xlApp.ActiveWorkbook

            ' If Utils.ValidWB rejects the active workbook, only the alert setting has changed so
            ' far, so restoring it is the only cleanup needed.
            If Not Utils.ValidWB(wbOrig) Then
                xlApp.DisplayAlerts = bDisplayAlerts
                Exit Sub
            End If

            Dim myFrmMNLAnalysis As frmMNLAnalysis = New frmMNLAnalysis()

            Dim bWkBkReadOnly As Boolean = wbOrig.ReadOnly
            ' A read-only workbook cannot hold saved choices. The save option is disabled on the
            ' form, and the save step further down also checks bWkBkReadOnly.
            myFrmMNLAnalysis.DisableSavingChoice = bWkBkReadOnly

            Trace.WriteLine("    Show Run MNL Analysis Form " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()

            Try
                Trace.WriteLine("    find hidden worksheet in original workbook " & Now.ToString("H:mm:ss:ffff"))
                Trace.Flush()

                ' Indexing Worksheets by a name that is not present throws. The catch below then
                ' leaves hiddenWkSht as Nothing, which is how absence is detected.
                hiddenWkSht = CType(wbOrig.Worksheets(HiddenSheetName), Excel.Worksheet)

                Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
                Trace.Flush()

            Catch ex As Exception

                Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
                Trace.Flush()

            End Try

            If IsNothing(hiddenWkSht) Then
                ' FINK file does not exist.
                bHasChoiceFile = True
            Else ' FINK file exists. Check for the information about choice file.
                ' Each saved setting is found by its label with Cells.Find and read from the cell
                ' just to its right (Offset(0, 1)). A count above 1 pre-ticks the matching option,
                ' so a saved count of exactly 1 leaves it unticked.
                bHasChoiceFile = False

                'Add resp ID column check
                If hiddenWkSht.Cells.Find("Id present?").Offset(0, 1).Value = 1 Then
                    myFrmMNLAnalysis.chk_RespIDColumn.Checked = True
                End If

                'Add cases available column check
                If hiddenWkSht.Cells.Find("Number of cases").Offset(0, 1).Value > 1 Then
                    myFrmMNLAnalysis.chk_MoreCases.Checked = True
                End If

                'Add Alternatives available column check
                If hiddenWkSht.Cells.Find("Number of alternatives").Offset(0, 1).Value > 1 Then
                    myFrmMNLAnalysis.chk_MoreAlternatives.Checked = True
                End If
            End If

            ' The data export and model runs happen only if the dialog closes with OK. Any other
            ' result drops straight to the temp file cleanup at the end.
            If (myFrmMNLAnalysis.ShowDialog() = DialogResult.OK) Then

                ' More than one latent segment with neither several alternatives nor several cases
                ' is a cross-sectional binary logit, which the message says is not identified. The
                ' run stops before any range is requested.
                If myFrmMNLAnalysis.numLatentSegMax.Value > 1 And Not myFrmMNLAnalysis.chk_MoreAlternatives.Checked And Not (myFrmMNLAnalysis.chk_MoreCases.Checked) Then
                    MessageBox.Show("The latent class choice model is not identified for the parameters you have provided (binary logit and cross-sectional data).")
                    xlApp.DisplayAlerts = bDisplayAlerts
                    Exit Sub
                End If

                ' The three flags are copied into fields because the prompt text, column counting
                ' and data export all depend on which identifier columns lead the range.
                _bRespondentsAvailable = myFrmMNLAnalysis.chk_RespIDColumn.Checked

                _bCasesAvailable = myFrmMNLAnalysis.chk_MoreCases.Checked

                _bAlternativesAvailable = myFrmMNLAnalysis.chk_MoreAlternatives.Checked

                ' SelMNLPref holds its values as strings; WriteCellRanges writes them back to the
                ' hidden sheet when saving.
                SelMNLPref.SignificanceLevel = CStr(myFrmMNLAnalysis.num_SignificanceLevel.Value)

                SelMNLPref.bGenerateConst = myFrmMNLAnalysis.chk_GenerateConstants.Checked

                ' A holdout percentage is used only when its radio button is both enabled and
                ' checked. Otherwise the threshold and all holdout settings are reset to zero.
                If (myFrmMNLAnalysis.rd_AsPercentage.Enabled And myFrmMNLAnalysis.rd_AsPercentage.Checked) Then
                    _lPercent_threshold = Convert.ToInt32(myFrmMNLAnalysis.num_HoldoutPercent.Value)
                    SelMNLPref.Holdout = CStr(1)
                    SelMNLPref.AsPercentage = CStr(1)
                    SelMNLPref.HoldoutPercent = CStr(_lPercent_threshold)

                Else
                    _lPercent_threshold = 0
                    SelMNLPref.Holdout = CStr(0)
                    SelMNLPref.AsPercentage = CStr(0)
                    SelMNLPref.HoldoutPercent = CStr(0)
                End If

                Dim lLastCase As Int64
                ' lLastCase goes to run_model as 1 or 0. When it is 1, the holdout percentage is
                ' recomputed later from the case count.
                If (myFrmMNLAnalysis.rd_LastCase.Enabled And myFrmMNLAnalysis.rd_LastCase.Checked) Then
                    lLastCase = 1
                    SelMNLPref.LastCase = CStr(1)

                Else
                    lLastCase = 0
                    SelMNLPref.LastCase = CStr(0)

                End If

                Trace.WriteLine("    User clicked ""Next"". Start Analysis " & Now.ToString("H:mm:ss:ffff"))
                Trace.Flush()


                Trace.WriteLine("    Selecting Choice Cell Range " & Now.ToString("H:mm:ss:ffff"))
                Trace.Flush()


                ' bring up the FINK selection screen

                'Adding cases and alternatives to the prompt
                Dim sbTitle As New StringBuilder()
                ' The prompt lists the expected leading columns in order (respondent ids, then
                ' cases, then alternatives), each present only if its box is ticked.
                sbTitle.Append("Please select Cell Range for Customer Choice Analysis." & vbCrLf & vbCrLf)

                'Either have all the available columns in the specified Cell Range or
                'have any 1 or 2 available columns such as Respondant ID, Cases or Alternatives
                Dim lContextId As Integer
                ' Each of the eight flag combinations picks its own help context id, which
                ' InputBox pairs with the MExl.chm help file. With no flags set, no column note is
                ' added.
                If _bRespondentsAvailable = True And _bCasesAvailable = True And _bAlternativesAvailable = True Then
                    sbTitle.Append("The first column should contain respondents' ids, the" & vbCrLf & "second column should contain cases, the third column" & vbCrLf & "should contain alternatives.")
                    lContextId = 2001

                ElseIf _bRespondentsAvailable = False And _bCasesAvailable = False And _bAlternativesAvailable = False Then
                    lContextId = 2002

                ElseIf _bRespondentsAvailable = True And _bCasesAvailable = False And _bAlternativesAvailable = False Then
                    sbTitle.Append("The first column should contain respondents' ids.")
                    lContextId = 2003

                ElseIf _bRespondentsAvailable = False And _bCasesAvailable = True And _bAlternativesAvailable = False Then
                    sbTitle.Append("The first column should contain cases.")
                    lContextId = 2004

                ElseIf _bRespondentsAvailable = False And _bCasesAvailable = False And _bAlternativesAvailable = True Then
                    sbTitle.Append("The first column should contain alternatives.")
                    lContextId = 2005

                ElseIf _bRespondentsAvailable = True And _bCasesAvailable = True And _bAlternativesAvailable = False Then
                    sbTitle.Append("The first column should contain respondents' ids, the" & vbCrLf & "second column should contain cases.")
                    lContextId = 2006

                ElseIf _bRespondentsAvailable = True And _bCasesAvailable = False And _bAlternativesAvailable = True Then
                    sbTitle.Append("The first column should contain respondents' ids, the" & vbCrLf & "second column should contain alternatives.")
                    lContextId = 2007

                ElseIf _bRespondentsAvailable = False And _bCasesAvailable = True And _bAlternativesAvailable = True Then
                    sbTitle.Append("The first column should contain cases, the" & vbCrLf & "second column should contain alternatives.")
                    lContextId = 2008

                End If

                Dim ChoiceRng As Object

                ' InputBox Type 8 makes Excel return a Range for a selection or False on Cancel.
                ' Without a hidden sheet there is no default. With one, the saved range text
                ' becomes the default and the saved case and alternative counts are loaded into
                ' SelMNLPref.
                If (bHasChoiceFile) Then
                    ChoiceRng = xlApp.InputBox(sbTitle.ToString(), "Customer Choice Analysis", , , , InstallInfo.GetPath(False) & "MExl.chm", lContextId, 8)
                Else
                    rngChoiceRange = hiddenWkSht.Cells.Find(What:="Choice Cell Range").Offset(0, 1)

                    ChoiceRng = xlApp.InputBox(sbTitle.ToString(), "Customer Choice Analysis", rngChoiceRange.Value, , , InstallInfo.GetPath(False) & "MExl.chm", lContextId, 8)

                    'Read the previous cases and alternatives from the hidden worksheet
                    SelMNLPref.Cases = CStr(hiddenWkSht.Cells.Find("Number of cases").Offset(0, 1).Text)
                    SelMNLPref.Alternatives = CStr(hiddenWkSht.Cells.Find("Number of alternatives").Offset(0, 1).Text)

                End If

                ' A Range result is stored both as a sheet-qualified address string in SelMNLPref
                ' and as the Range used for all counting below.
                If (TypeOf ChoiceRng Is Excel.Range) Then
                    If (Not IsNothing(ChoiceRng)) Then
                        SelMNLPref.ChoiceCellRange = CStr("''" & ChoiceRng.Worksheet.Name & "'!" & ChoiceRng.Address.ToString())

                        rngChoiceRange = CType(ChoiceRng, Excel.Range)

                        Trace.WriteLine("    Selected Choice Cell Range " & Now.ToString("H:mm:ss:ffff"))
                        Trace.Flush()
                    Else
                        xlApp.DisplayAlerts = bDisplayAlerts
                        Exit Sub
                    End If

                ElseIf (ChoiceRng = False) Then
                    xlApp.DisplayAlerts = bDisplayAlerts
                    Exit Sub
                End If

                ' Saving happens only for a writable workbook with the save box ticked. A hidden
                ' sheet is created first when none was found, then WriteCellRanges records the
                ' current SelMNLPref values on it.
                If Not bWkBkReadOnly And myFrmMNLAnalysis.chk_SaveChoice.Checked Then
                    ' Name Hidden Workbook
                    ' Set Column A:A width to 2.
                    If bHasChoiceFile Then
                        Trace.WriteLine("    Adding worksheet for hidden sheet " & Now.ToString("H:mm:ss:ffff"))
                        Trace.Flush()

                        hiddenWkSht = wbOrig.Worksheets.Add()

                        Trace.WriteLine("    Added worksheet for hidden sheet " & Now.ToString("H:mm:ss:ffff"))
                        Trace.Flush()

                        hiddenWkSht.Name = HiddenSheetName
                        ' xlSheetHidden keeps the sheet out of view while leaving it reachable by
                        ' name through wbOrig.Worksheets on the next run.
                        hiddenWkSht.Visible = Excel.XlSheetVisibility.xlSheetHidden

                        Trace.WriteLine("    Modified worksheet for hidden sheet " & Now.ToString("H:mm:ss:ffff"))
                        Trace.Flush()

                        hiddenWkSht.Columns("A:A").ColumnWidth = 2

                    End If

                    If Not IsNothing(hiddenWkSht) Then WriteCellRanges(hiddenWkSht, SelMNLPref)
                End If

                Trace.WriteLine("    Get counts of Respondents, Alternatives, Cases & Variables. " & Now.ToString("H:mm:ss:ffff"))
                Trace.Flush()
                'Calculate the number of cases, alternatives, respondents and variables
                Dim iOffset As Integer = 0

                If _bRespondentsAvailable Then iOffset += 1

                If _bCasesAvailable Then
                    iOffset += 1
                    _iCases = GetNoOfCasesInRanges(rngChoiceRange, iOffset)
                Else
                    ' A missing column is treated as one case or one alternative, so the divisions
                    ' below still have a non-zero divisor.
                    _iCases = 1
                End If


                If _bAlternativesAvailable Then
                    iOffset += 1
                    _iAlternatives = GetNoOfAlternativesInRanges(rngChoiceRange, iOffset)
                Else
                    _iAlternatives = 1
                End If

                ' One header row is subtracted and the remaining rows are split into respondent
                ' blocks of cases times alternatives. For example, 61 rows with 3 cases and 4
                ' alternatives give 60 / 12 = 5 respondents.
                _iRespondents = CInt((rngChoiceRange.Rows.Count - 1) / (_iCases * _iAlternatives))

                ' The extra 1 is the choice column that follows the identifiers. With all three
                ' identifiers and 9 columns, 9 - (3 + 1) = 5 explanatory variables.
                _iVariables = rngChoiceRange.Columns.Count - (iOffset + 1)

                ' ReDim sizes the name arrays to the counts just found; the loops near the end of
                ' the data file write whatever they hold, one per line.
                ReDim _sVariables(_iVariables - 1)

                ReDim _sAlternatives((_iAlternatives - 1))

                Dim lSegments As Integer = 1
                lSegments = CInt(myFrmMNLAnalysis.numLatentSegMax.Value)
                Dim bWarning As Boolean = False
                ' With several segments, a single case per respondent and at least three
                ' alternatives, the run continues but the small-segment warning is set.
                If myFrmMNLAnalysis.numLatentSegMax.Value > 1 And _iCases = 1 And _iAlternatives >= 3 Then
                    bWarning = True
                End If
                ' For binary data with repeated cases, the case count must exceed 2 × segments −
                ' 1. For example, a maximum of 3 segments needs more than 5 cases, so 5 cases
                ' stops here while 6 cases goes on to the warning.
                If myFrmMNLAnalysis.numLatentSegMax.Value > 1 And _iCases > 1 And _iAlternatives = 1 And _iCases <= (2 * lSegments - 1) Then
                    MessageBox.Show("This binary logit latent class model you specify is not identified.  The number of cases per respondent is insufficient for the maximum number of segments specified.  Reduce the maximum number of segments and try again.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                    xlApp.DisplayAlerts = bDisplayAlerts
                    Exit Sub
                End If
                ' And binds tighter than Or in VB, so this reads as (several cases, one
                ' alternative and enough cases) or (several respondents and three or more
                ' alternatives); either one sets the warning.
                If myFrmMNLAnalysis.numLatentSegMax.Value > 1 AndAlso (_iCases > 1 And _iAlternatives = 1 And _iCases > (2 * lSegments - 1) Or _iRespondents > 1 And _iAlternatives >= 3) Then
                    bWarning = True
                End If

                If bWarning = True Then
                    MessageBox.Show("Beware of solutions in which some segments have small sizes.  As a general rule of thumb, it would be good to have at least 5-10 respondents in a segment for each parameter estimated.  Also, because you do not have multiple cases per respondent, it would be a good idea to re-run the program several times to check for convergence in the multiple solutions.   If some segments still have small sizes, try reducing the maximum number of segments.", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If

                ' Each list item is a String array holding one row of the range. Rows are read
                ' back by index both for the data file and for the means below.
                Dim arlChoiceArray As ArrayList = AddRangeToArrayList(rngChoiceRange)


                ' For a last-case holdout, the percentage becomes one case's share per respondent:
                ' 4 cases give 25, and 3 cases give CInt(33.33) = 33.
                If myFrmMNLAnalysis.rd_LastCase.Enabled And myFrmMNLAnalysis.rd_LastCase.Checked Then
                    SelMNLPref.HoldoutPercent = CStr(100 / _iCases)
                    _lPercent_threshold = CInt(100 / _iCases)
                End If

                ' Get the name of the temp file
                Trace.WriteLine("    Get temp file names " & Now.ToString("H:mm:ss:ffff"))
                Trace.Flush()


                ' GetTempFileName creates an empty file, so AppendText starts writing at its
                ' beginning.
                sTmpDatFile = Path.GetTempFileName()

                ' export the FINK file to a temporary file.
                Dim objTextDS As StreamWriter = File.AppendText(sTmpDatFile)

                Trace.WriteLine("    Writing MNL Data to temp Datafile. " & Now.ToString("H:mm:ss:ffff"))
                Trace.Flush()

                ' The header line holds the row count, variable count, alternative count and
                ' respondent count, followed by a fixed run of settings, all separated by spaces.
                objTextDS.WriteLine("Choice-based Segmentation --")
                objTextDS.Write(arlChoiceArray.Count)
                objTextDS.Write(" ")
                ' Unlike _iVariables, this count subtracts only the identifier columns, so it
                ' includes the choice column.
                Dim iNoOfVariables As Int32 = rngChoiceRange.Columns.Count
                If _bRespondentsAvailable Then
                    iNoOfVariables -= 1
                End If
                If _bCasesAvailable Then
                    iNoOfVariables -= 1
                End If
                If _bAlternativesAvailable Then
                    iNoOfVariables -= 1
                End If
                objTextDS.Write(iNoOfVariables)
                objTextDS.Write(" ")
                objTextDS.Write(_iAlternatives)
                objTextDS.Write(" ")
                objTextDS.Write(_iRespondents)
                objTextDS.Write(" ")
                objTextDS.Write("0 1 0.05 1 0 0 0 ")
                objTextDS.WriteLine()

                objTextDS.Flush()

                ' Obs equals the identifier column count and is therefore the index of the choice
                ' column in each row array.
                Dim Obs As Integer = 0

                If _bRespondentsAvailable Then
                    Obs += 1
                End If
                If _bCasesAvailable Then
                    Obs += 1
                End If
                If _bAlternativesAvailable Then
                    Obs += 1
                End If

                Dim sData As String() = arlChoiceArray.Item(0)

                ' daTest mirrors the written values as Doubles, with one row per list item and one
                ' column per value from the choice column on. The demo hash is computed from it.
                Dim iRowNo As Integer
                Dim iColNo As Integer

                ' read the response data
                Dim daTest(arlChoiceArray.Count - 1, sData.GetUpperBound(0) - Obs) As Double
                ' loop column, Write it into temp dataset
                Try
                ' Each value is converted from string to Double as it is written. Text that cannot
                ' convert throws; the handler then closes and deletes the partly written file and
                ' rethrows to the outer handler.
                For iRowNo = 0 To arlChoiceArray.Count - 1
                    sData = arlChoiceArray.Item(iRowNo)
                    For iColNo = Obs To sData.GetUpperBound(0)
                        objTextDS.Write(" ")
                        Dim uTmp As Double = sData.GetValue(iColNo)
                        daTest(iRowNo, iColNo - Obs) = uTmp
                        objTextDS.Write(uTmp.ToString)
                    Next
                    objTextDS.WriteLine()
                Next
                Catch
                    objTextDS.Close()
                    File.Delete(sTmpDatFile)
                    Throw
                End Try

                Trace.WriteLine("   Demo?  " & bDemo)
                Trace.Flush()

                ' In demo mode, the hash of the exported numbers must equal the one
                ' Licensing.GetDefaultHash returns for this workbook and hidden sheet. Otherwise
                ' the demo message is shown and no model is run.
                If bDemo Then

                    'Verify the hash; on a mismatch show the demo message and stop
                    Dim sHash2 As String = Licensing.Findhash(daTest)
                    Dim sHash As String = Licensing.GetDefaultHash(wbOrig, HiddenSheetName)

                    If (String.Compare(sHash2, sHash) <> 0) Then
                        Trace.WriteLine("Saved:  " + sHash)
                        Trace.Flush()
                        Licensing.MessageBoxCommercialDemo()
                        Exit Sub
                    End If

                End If

                ' After the numeric rows come a Choice label line, then one line per variable name
                ' and one per alternative name.
                objTextDS.WriteLine("Choice")

                For iRowNo = 0 To _sVariables.GetUpperBound(0)
                    objTextDS.WriteLine(_sVariables(iRowNo))
                Next iRowNo

                For iRowNo = 0 To _sAlternatives.GetUpperBound(0)
                    objTextDS.WriteLine(_sAlternatives(iRowNo))
                Next iRowNo


                objTextDS.Flush()
                ' The data file is closed before the loop because run_model receives it by path on
                ' each run; it is deleted only in the cleanup after all runs.
                objTextDS.Close()

                Trace.WriteLine("    MNL Data written in temp Datafile. " & Now.ToString("H:mm:ss:ffff"))
                Trace.Flush()

                ' Each run re-reads the tolerance and step settings and builds its own output
                ' workbook, so numRuns runs give that many result sets from the same data file.
                For iRun As Integer = 1 To myFrmMNLAnalysis.numRuns.Value

                    Trace.WriteLine("    Calling run_model function. " & Now.ToString("H:mm:ss:ffff"))
                    Trace.Flush()

                    ' The previous run's output files are deleted and new names are taken, so each
                    ' call gets fresh temporary files.
                    If (File.Exists(sChoiceFile)) Then File.Delete(sChoiceFile)
                    If (File.Exists(sTmpLogFile)) Then File.Delete(sTmpLogFile)
                    If (File.Exists(sSummaryFile)) Then File.Delete(sSummaryFile)
                    sChoiceFile = Path.GetTempFileName()
                    sTmpLogFile = Path.GetTempFileName()
                    sSummaryFile = Path.GetTempFileName()

                    dTRunTime = CDbl(myFrmMNLAnalysis.numTLog.Value)
                    dTGrad = CDbl(myFrmMNLAnalysis.numTGrad.Value)
                    dTPar = CDbl(myFrmMNLAnalysis.numTPar.Value)
                    dTObj = CDbl(myFrmMNLAnalysis.numTObj.Value)

                    Dim iConst As Integer

                    ' run_model receives 2 when constants are to be generated and 1 otherwise.
                    If myFrmMNLAnalysis.chk_GenerateConstants.Checked Then
                        iConst = 2
                    Else
                        iConst = 1
                    End If

                    Dim iEMax As Integer = CInt(myFrmMNLAnalysis.numEsteps.Value)
                    Dim iMMax As Integer = CInt(myFrmMNLAnalysis.numMsteps.Value)

                    Dim frmHolder As New System.Windows.Forms.Control
                    Dim iHinstance As Integer = CInt(applicationObject.Hinstance)
                    Dim iHwnd As Integer = CInt(applicationObject.Hwnd)

                    ' The result arrays are allocated anew for each run, with bounds taken from
                    ' the segment, variable, alternative, respondent and case counts. They are
                    ' handed to run_model by their first element.
                    Dim daSegSize(0 To lSegments, 0 To _iAlternatives + _iVariables, 0 To 3) As Double

                    Dim diSegCatUtilCount(0 To 2, 0 To _iAlternatives, 0 To _iAlternatives) As Integer
                    Dim daSegCat(0 To lSegments, 0 To _iVariables, 0 To _iAlternatives, 0 To _iAlternatives) As Double

                    Dim daSegCatUtilTotal(0 To _iVariables + _iAlternatives, 0 To _iAlternatives) As Double
                    Dim daSegCatUtilMean(0 To _iAlternatives, 0 To _iVariables + _iAlternatives) As Double

                    Dim daSegUtilAvg(0 To lSegments, 0 To 3) As Double


                    Dim daProbClassG(0 To 2, 0 To (_iAlternatives + lSegments), 0 To _iRespondents, 0 To _iCases) As Double


                    ' The segment count variables start at zero before the call; the trace after
                    ' the call logs the suggested and retained figures.
                    Dim iSegmentsSug As Integer
                    Dim iSegmentSug As Integer
                    iSegmentsSug = 0
                    Dim iSegments As Integer = 0

                    Trace.WriteLine("            TmpLog=" + sTmpLogFile)
                    Trace.WriteLine("            Data  =" + sTmpDatFile)
                    Trace.WriteLine("           Summary=" + sSummaryFile)
                    Trace.Flush()

                    ' Invoke native code
                    run_model(_iVariables, _iAlternatives,
                              sChoiceFile, sTmpLogFile, sTmpDatFile, sSummaryFile,
                              iHwnd, iHinstance,
                              lSegments,
                              _lPercent_threshold,
                              iEMax,
                              iMMax,
                              dTRunTime, dTGrad, dTPar, dTObj,
                              lLastCase,
                              iConst,
                              "",
                              "notepad.exe",
                              ClassId,
                              iSegmentsSug,
                              iSegments,
                              iSegmentSug,
                              daSegCatUtilTotal(0, 0),
                              daSegSize(0, 0, 0),
                              diSegCatUtilCount(0, 0, 0),
                              daSegCat(0, 0, 0, 0),
                              daProbClassG(0, 0, 0, 0),
                              daSegUtilAvg(0, 0)
                              )


                    Trace.WriteLine("    Called run_model function. " & Now.ToString("H:mm:ss:ffff"))
                    Trace.WriteLine("      " & iSegmentSug & " suggested, " & iSegmentsSug & " retained.")

                    Dim iNoOfAlternatives(0 To _iAlternatives) As Integer

                    Dim icounter1 As Integer = 0
                    Dim icounter2 As Integer = 0

                    ' Initializing a array to store the mean part worts of different alternatives.
                    For iColNo = 0 To daSegCatUtilMean.GetUpperBound(1)
                        For iRowNo = 0 To daSegCatUtilMean.GetUpperBound(0)
                            daSegCatUtilMean(iRowNo, iColNo) = 0
                            iNoOfAlternatives(iRowNo) = 0
                        Next
                    Next

                    ' Without an alternatives column, every second row is read. A choice value of
                    ' 1 sends its variables to bucket 0; any other value sends them to bucket 1.
                    If Not myFrmMNLAnalysis.chk_MoreAlternatives.Checked Then
                        For icounter1 = 0 To arlChoiceArray.Count - 1 Step 2
                            If arlChoiceArray.Item(icounter1)(Obs) = 1 Then
                                iNoOfAlternatives(0) += 1
                                icounter2 = 0
                            Else
                                iNoOfAlternatives(1) += 1
                                icounter2 = 1
                            End If
                            For iColNo = 0 To _iVariables - 1
                                daSegCatUtilMean(icounter2, iColNo) += arlChoiceArray.Item(icounter1)(1 + Obs + iColNo)
                            Next
                        Next
                    Else
                        ' With an alternatives column, only rows whose choice value is 1 count,
                        ' and the row index modulo the alternative count gives the alternative.
                        ' For example, with 4 alternatives, row 6 adds to alternative 2.
                        For icounter1 = 0 To arlChoiceArray.Count - 1
                            If arlChoiceArray.Item(icounter1)(Obs) = 1 Then
                                icounter2 = icounter1 Mod _iAlternatives

                                ' Calculating the summation of the mean part worths
                                iNoOfAlternatives(icounter2) += 1
                                For iColNo = 0 To _iVariables - 1
                                    daSegCatUtilMean(icounter2, iColNo) += arlChoiceArray.Item(icounter1)(1 + Obs + iColNo)
                                Next
                            End If
                        Next
                    End If

                    ' finding the mean part worths
                    For iColNo = 0 To _iVariables - 1
                        ' Each sum is divided by the number of rows that fed it. An alternative
                        ' that received no row divides 0 by 0 in Double arithmetic and yields NaN.
                        For iRowNo = 0 To _iAlternatives - 1
                            daSegCatUtilMean(iRowNo, iColNo) /= iNoOfAlternatives(iRowNo)
                        Next
                    Next

                    Trace.Flush()
                    ' Screen updating is turned on before the output workbook is built.
                    xlApp.ScreenUpdating = True

                    Trace.WriteLine("    Creating MNL Analysis Worksheet. " & Now.ToString("H:mm:ss:ffff"))
                    Trace.Flush()

                    ' CreateAnalysisWbk receives the counts, the raw rows and all result arrays of
                    ' this run, including the means computed just above.
                    CreateAnalysisWbk(_iVariables, _iAlternatives, _iRespondents, _iCases, 0, lSegments, iSegmentsSug, iSegments, iSegmentSug, arlChoiceArray, daSegCatUtilTotal, daSegCatUtilMean, diSegCatUtilCount, daSegSize, daSegCat, daProbClassG, daSegUtilAvg)
                Next

                Trace.WriteLine("    Created MNL Analysis Worksheet. " & Now.ToString("H:mm:ss:ffff"))
                Trace.Flush()

            End If


            ' delete the temp file
            If (File.Exists(sChoiceFile)) Then
                ' This cleanup runs whether or not the dialog was accepted; names never assigned
                ' are empty, and File.Exists returns False for them.
                File.Delete(sChoiceFile)
            End If
            If (File.Exists(sTmpLogFile)) Then
                File.Delete(sTmpLogFile)
            End If
            If (File.Exists(sTmpDatFile)) Then
                File.Delete(sTmpDatFile)
            End If
            If (File.Exists(sSummaryFile)) Then
                File.Delete(sSummaryFile)
            End If
            ' Screen updating and the user's alert setting are restored on normal completion.
            xlApp.ScreenUpdating = True
            xlApp.DisplayAlerts = bDisplayAlerts


        Catch ex As Exception
            ' Exceptions from anywhere in the procedure land here, including the one rethrown by
            ' the data export. Each is written to the trace log.
            Trace.WriteLine("    Exception in MNLAnalysis::RunAnalysis:")
            Trace.WriteLine(ex.ToString)
            Trace.Flush()

            ' Exceptions carrying the message "No Message" are logged but not shown in a message
            ' box.
            If ex.Message <> "No Message" Then
                ' used for internal checks
                MsgBox(ex.Message)
            End If

            ' The Excel settings are restored here as well, so a failure does not leave alerts
            ' switched off.
            xlApp.ScreenUpdating = True
            xlApp.DisplayAlerts = bDisplayAlerts
        End Try
    End Sub

#End Region


End Class
