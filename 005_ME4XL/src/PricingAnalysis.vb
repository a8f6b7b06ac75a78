' Builds a price-response analysis in Excel from survey answers, and also builds blank input
' templates for that analysis. RunAnalysis reads a purchase-likelihood scale and a
' respondents-by-price grid from ranges the user picks, then averages the mapped probabilities at
' each price. It fits a ceiling-scaled logistic curve by minimizing PriceSum with the Amebsa
' simplex routine, and writes tables, a hidden 3001-point prediction sheet and two scatter charts
' into a new workbook, ending with a copy of the inputs made by RecreateDataSheet. CreateTemplate
' lays out an editable scale, with defaults from GetProbability, and an empty response grid. Both
' paths store range addresses through SavedPreferences and WriteCellRanges on a hidden sheet, and
' RunAnalysis reads that sheet back to fill its InputBox defaults.
Imports MEX3GUI
Imports System.Windows.Forms
Imports Microsoft.Office.Interop

Public Class PricingAnalysis
    ''' <summary>
    ''' Name of the hidden worksheet that holds the saved input ranges. RunAnalysis looks for it in
    ''' the active workbook and creates it there on demand, and CreateTemplate creates it in each
    ''' template, so all three places must agree on this one name.
    ''' </summary>
    Private Const HiddenSheetName As String = "pricing_me_hidden"
    ''' <summary>
    ''' These three labels are written into column B of the hidden sheet by WriteCellRanges.
    ''' RunAnalysis finds them with Cells.Find and reads the value one cell to the right, so
    ''' changing a label stops older saved sheets from being read.
    ''' </summary>
    Private Const srLikelihood As String = "Likelihood Scale"
    Private Const srResponses As String = "Respondents Data"
    Private Const srRespondentIDs As String = "Respondent IDs Present?"
    ''' <summary>
    ''' Instruction line shared by the template and the Data copy; it sits in column B just above
    ''' the respondents grid in both layouts.
    ''' </summary>
    Private Const srRespondentsMatrixLine2 As String = "Please enter the price levels tested in the Respondents/Price Levels row below, and the responses from each respondent in the appropriate cell."
    ''' <summary>
    ''' Renames the given sheet to "Data" and writes a static copy of the two input ranges into it,
    ''' in the same layout as the template: a notice block from row 2, the scale grid from row 6 and
    ''' the respondents grid from row 12. When bIDPresent is False, the responses shift one column
    ''' right and column B receives generated "Respondent n" labels. Only values are copied, so the
    ''' charts built by RunAnalysis never read this sheet.
    ''' </summary>
    Private Sub RecreateDataSheet(ByRef appObj As Excel.Application, ByRef wksDataSheet As Excel.Worksheet, ByRef rngLikelihood As Excel.Range, ByRef rngResponses As Excel.Range, ByVal bIDPresent As Boolean)

        ' Four rows by two columns, written to the one-column range B2:B5. Only three notice
        ' strings are filled, so B5 stays empty and the array's second column falls outside the
        ' range.
        Dim oVals(3, 1) As Object
        Dim iLastRow As Integer
        Dim rngDest As Excel.Range
        Dim lLoop1 As Integer
        Dim iNumConjoint As Integer

        With wksDataSheet

            .Name = "Data"

            .Columns("A:A").ColumnWidth = 2
            .Columns("B:B").ColumnWidth = 24.78
            iLastRow = 2
            rngDest = wksDataSheet.Range(wksDataSheet.Cells(iLastRow, 2), wksDataSheet.Cells(iLastRow + 3, 2))

            oVals(0, 0) = "A copy of the data used to run the Pricing analysis is provided here for your convenience."
            oVals(1, 0) = "Updating the data here will NOT update the charts."
            oVals(2, 0) = "Workbook generated on " & DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString

            rngDest.Value = oVals
            rngDest.Font.Size = 10
            rngDest.Font.Bold = True
            rngDest.Font.ColorIndex = 3

            ' Row 4 holds the timestamp line; it is restyled smaller and grey after the red bold
            ' formatting applied to the whole block.
            iLastRow += 2
            rngDest = wksDataSheet.Range(wksDataSheet.Cells(iLastRow, 2), wksDataSheet.Cells(iLastRow, 2))

            rngDest.Font.Size = 8
            rngDest.Font.ColorIndex = 16

            iLastRow += 2

            ' Reused as a 3x2 buffer for the row labels; only its first two column-0 cells land in
            ' the two-cell range B8:B9.
            ReDim oVals(2, 1)

            ' The scale grid starts at row 6, so its labels go to rows 8 and 9 in column B, and
            ' the scale values go beside them from column C.
            FormatGrid(wksDataSheet, iLastRow, 2, 1, rngLikelihood.Columns.Count, "Likelihood of Purchase Scale", "Scale options (e.g., ""on a scale from 1 to 5"") and associated purchase probabilities.", 0, "", "")

            oVals(0, 0) = "Scale Options"
            oVals(1, 0) = "Associated Probabilities"

            'Write Labels
            rngDest = wksDataSheet.Range(wksDataSheet.Cells(iLastRow + 2, 2), wksDataSheet.Cells(iLastRow + 3, 2))
            rngDest.Value = oVals

            'Write likelihoods and ratings
            ReDim oVals(rngLikelihood.Rows.Count, rngLikelihood.Columns.Count)
            ' Range.Value on a multi-cell range returns a new 1-based 2D array that replaces the
            ' ReDim above. It is written back unchanged: two rows by as many columns as the source
            ' scale.
            oVals = rngLikelihood.Value
            rngDest = wksDataSheet.Range(wksDataSheet.Cells(iLastRow + 2, 3), wksDataSheet.Cells(iLastRow + 3, 2 + rngLikelihood.Columns.Count))
            rngDest.Value = oVals


            'Now format the scale.
            iLastRow += 2
            ' iLastRow is now 8, the options row, so row 9 is the probabilities row that gets
            ' percent style. The formatted range reaches one column past the data.
            rngDest = wksDataSheet.Range(wksDataSheet.Cells(iLastRow + 1, 3), wksDataSheet.Cells(iLastRow + 1, 3 + rngLikelihood.Columns.Count))
            rngDest.Style = "Percent"
            rngDest.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

            rngDest = wksDataSheet.Range(wksDataSheet.Cells(iLastRow, 2), wksDataSheet.Cells(iLastRow + 1, 2))
            rngDest.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            rngDest.Font.Bold = True

            'Put the respondents' data in next (down a bit)
            iLastRow += 4
            ' iLastRow is now 12, the top of the respondents grid. When IDs are present the first
            ' response column holds them, so the grid is sized one price column narrower.
            ' Rows.Count - 1 leaves out the price-level row.
            iNumConjoint = rngResponses.Columns.Count
            If bIDPresent Then
                iNumConjoint -= 1
            End If
            FormatGrid(wksDataSheet, iLastRow, 2, rngResponses.Rows.Count - 1, iNumConjoint, "Respondent Data", "Purchase likelihood obtained for each price level from each respondent.", 1, "Respondents", "Price Levels")

            'Write the label
            rngDest = wksDataSheet.Range(wksDataSheet.Cells(iLastRow + 2, 2), wksDataSheet.Cells(iLastRow + 2, 2))
            rngDest.Value = srRespondentsMatrixLine2

            'Copy the actual respondents data
            ReDim oVals(rngResponses.Rows.Count, rngResponses.Columns.Count)
            oVals = rngResponses.Value
            ' With IDs, the whole source block, ID column included, starts at B15 so each ID stays
            ' beside its answers. Example: an 11x6 source lands in B15:G25.
            If bIDPresent Then
                'Respondent IDs are part of the data
                rngDest = wksDataSheet.Range(wksDataSheet.Cells(iLastRow + 3, 2), wksDataSheet.Cells(iLastRow + 2 + rngResponses.Rows.Count, 1 + rngResponses.Columns.Count))
                rngDest.Value = oVals

            Else
                'No respondent IDs, labeled 1, 2, ...
                rngDest = wksDataSheet.Range(wksDataSheet.Cells(iLastRow + 3, 3), wksDataSheet.Cells(iLastRow + 2 + rngResponses.Rows.Count, 2 + rngResponses.Columns.Count))
                ' Without IDs the block starts at C15, leaving column B free for generated labels;
                ' row 15 is the price-level row.
                rngDest.Value = oVals

                'Create the Respondents IDs
                'Find the number of rows
                ReDim oVals(rngResponses.Rows.Count - 1, 1)

                ' One label is built per source row, but the target range from B16 down has one
                ' cell fewer, because the price row gets no label. Example: 11 source rows build
                ' Respondent 1 to 11, and B16:B25 receives Respondent 1 to 10, one per answer row.
                For lLoop1 = 0 To rngResponses.Rows.Count - 1
                    oVals(lLoop1, 0) = "Respondent " & lLoop1 + 1
                Next lLoop1
                'Copy into worksheet
                rngDest = wksDataSheet.Range(wksDataSheet.Cells(iLastRow + 4, 2), wksDataSheet.Cells(iLastRow + 2 + rngResponses.Rows.Count, 2))
                rngDest.Value = oVals

            End If


        End With   'With wksDataSheet

    End Sub

    ''' <summary>
    ''' Order of work: read saved defaults from the hidden sheet, show the settings dialog, ask for
    ''' the two ranges, optionally save them, average the answers per price, fit the curve, then
    ''' build the output workbook. Cancelling the settings dialog returns quietly. Cancelling either
    ''' InputBox throws an exception to the caller instead.
    ''' </summary>
    Public Sub RunAnalysis(ByVal applicationObject As Object, ByVal bDemo As Boolean)
        'Prepares the data for the Excel chart -- this function DOES write cell data

        'ABSTRACT:
        'This function takes the data from the respondents, writes it in a sheet, computes Revenues,
        'optimizes the function for revenues, and puts everything on a chart.

        'Local Variables
        Dim frmSettings As New frmPricingAnalysis
        ' Help topic id passed, with the help file path, to both InputBox prompts.
        Dim iHelpContext As Integer = 1
        Dim lScaleOptions As Integer    'The number of scale options
        Dim lPriceLevels As Integer     'The number of price levels
        Dim lMaxRow As Integer          'The number of rows, minus the row with price levels
        Dim iIDColumns As Integer       'The number of respondent ID columns
        Dim iIDOffset As Integer
        Dim dC As Double    'Intercept
        Dim dB As Double    'Slope
        Dim dOptimalProbability As Double   'Ceiling (max. prob.)
        Dim dMaxLikelihood As Double    'The sum of squared errors
        Dim dLikelihoods() As Double    'The number of answers for each price level
        Dim dRevenues() As Double       'The respondents' average likelihoods for each price level
        Dim dOptSolnRevenue() As Double 'The expected revenues for each price level
        Dim dCoeff() As Double   'The coefficients
        Dim oc As BeGradOpt
        Dim liOptimizeFuncValues() As Double
        Dim btOptimizeFuncValues() As Double
        Dim dResponses(,) As Double
        Dim oScale(,) As Object
        Dim oResponses(,) As Object
        Dim myarr1(,) As Object
        Dim oPredictions(,) As Object
        Dim sDatasheetRange As String = "Pricing Analysis"
        Dim MyApp As New frmPricingAnalysis
        Dim sInputRange As String
        Dim sRespondentIDs As Boolean
        Dim bReadOnly As Boolean
        Dim bDelete As Boolean
        Dim itemp As Integer
        Dim iLastDataSheetRow As Integer
        Dim iPrice As Integer
        Dim lLoop As Integer
        Dim lNumObservations As Integer
        Dim lNumSVert As Integer
        Dim liStraightF1(,) As Double   'The straight line starting vertices
        Dim liFunctionF1() As Double    'The function values at the starting vertices
        Dim liSingleVertexStartF1() As Double       'Used to initialize the Starting Vertices
        Dim oAmebsa As Amebsa
        Dim dPrice As Double
        Dim dProbability As Double
        Dim dPriceMax As Double
        Dim dPriceMin As Double
        Dim dPriceStep As Double
        Dim iNumDataPts As Integer
        Dim dOptimalPrice As Double
        Dim dOptimalLikelihood As Double
        Dim dOptimalRevenue As Double

        Dim appObj As Object
        Dim blankWorkbook As Object
        Dim hiddenWorksheet As Object
        Dim vSelection As Object
        Dim vLikelihoodSelection As Object
        Dim vRespondentsSelection As Object
        Dim CurrCellRange As PricingAnalysis.SavedPreferences
        Dim wbkDupWorkbook As Object
        Dim wksDupDataSheet As Object
        Dim wksChartData As Object
        Dim oscNewSheet As Object
        Dim chtRevenue As Object
        Dim chtLikelihood As Object
        Dim oRange As Object
        Dim rngPieces As Object
        Dim rngPriceSeries As Excel.Range
        Dim rngModelSeries As Excel.Range
        Dim rngObsPrices As Excel.Range
        Dim rngObsValues As Excel.Range
        Dim rngOptPrice As Excel.Range
        Dim rngOptValue As Excel.Range
        Dim scSeries As Excel.Series

        iIDColumns = 0

        Trace.WriteLine("    RunAnalysis:  Entered " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        Dim strRangeLikelihood As String = ""
        Dim strRangeResponses As String = ""

        appObj = applicationObject

        ' The analysis always reads from whichever workbook is active when it is called. If
        ' ValidWB rejects it, the sub returns before any dialog appears.
        blankWorkbook = appObj.ActiveWorkbook

        'Exit the function now if there is no valid workbook.
        If ValidWB(blankWorkbook) = False Then
            Exit Sub
        End If

        ' A read-only workbook cannot keep preferences, so the dialog is told to disable its save
        ' option.
        bReadOnly = blankWorkbook.ReadOnly
        MyApp.DisableSavingChoice = bReadOnly

        Try
            Trace.WriteLine("    find hidden worksheet in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()

            ' Indexing Worksheets by a missing name raises an exception. Catching it is how a
            ' workbook without saved preferences is detected, and Nothing then marks the sheet as
            ' absent.
            hiddenWorksheet = blankWorkbook.Worksheets(HiddenSheetName)

            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As Exception
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
            hiddenWorksheet = Nothing
        End Try

        ' bDelete True means the hidden sheet is missing and has to be created later if the user
        ' chooses to save.
        If IsNothing(hiddenWorksheet) Then
            bDelete = True
        Else
            bDelete = False

            ' Each saved value sits one cell to the right of its label. A missing label leaves
            ' that InputBox default empty.
            If Not IsNothing(hiddenWorksheet.Cells.Find(srLikelihood)) Then
                strRangeLikelihood = hiddenWorksheet.Cells.Find(srLikelihood).Offset(0, 1).Value
            End If

            If Not IsNothing(hiddenWorksheet.Cells.Find(srResponses)) Then
                strRangeResponses = hiddenWorksheet.Cells.Find(srResponses).Offset(0, 1).Value
            End If
            ' The ID checkbox is cleared only when the stored flag compares equal to "FALSE"; with
            ' no flag row at all it defaults to checked.
            If Not IsNothing(hiddenWorksheet.Cells.Find(srRespondentIDs)) Then
                If hiddenWorksheet.Cells.Find(srRespondentIDs).Offset(0, 1).Value = "FALSE" Then
                    MyApp.chkRespondentIDs.Checked = False
                Else
                    MyApp.chkRespondentIDs.Checked = True
                End If
            Else
                MyApp.chkRespondentIDs.Checked = True
            End If


        End If

        'Find out if there are respondent IDs
        Select Case MyApp.ShowDialog()
            ' Cancel on the settings dialog ends the run before any ranges are requested or
            ' anything is written.
            Case System.Windows.Forms.DialogResult.Cancel
                Exit Sub
        End Select

        ' iIDColumns becomes 1 when the first response column holds IDs. Every later column index
        ' into oResponses adds it, so price column k is found at iIDColumns + k.
        sRespondentIDs = MyApp.chkRespondentIDs.Checked
        If sRespondentIDs Then
            iIDColumns += 1
        End If

        sInputRange = "Please enter Cell Range for Likelihood of Purchase Scale." & vbCr & vbCr & "The first row should contain Scale Options, and the second row should contain Associated Probabilities."

        ' Type 8 makes Excel's InputBox return a Range, or False when cancelled, and the TypeOf
        ' test below tells the two apart. The saved address, if any, is offered as the default.
        vSelection = appObj.InputBox(sInputRange, sDatasheetRange, strRangeLikelihood, , , InstallInfo.GetPath(False) & "Dolphin.chm", iHelpContext, 8)

        If TypeOf vSelection Is Excel.Range Then
            If IsNothing(vSelection) Then Throw New Exception("Nothing selected.")
        Else
            'User pressed CANCEL
            Throw New Exception("No range selected")
        End If
        vLikelihoodSelection = vSelection

        'Now ask for the respondents' data
        If sRespondentIDs Then
            sInputRange = "Please enter Cell Range for Respondent Data." & vbCr & vbCr & "The first row should contain Price Levels, and the first column should contain Respondents’ ids."
        Else
            sInputRange = "Please enter Cell Range for Respondent Data." & vbCr & vbCr & "The first row should contain Price Levels."
        End If

        ' Same prompt for the responses grid. Its first row must hold prices and, when IDs are on,
        ' its first column must hold the IDs.
        vSelection = appObj.InputBox(sInputRange, sDatasheetRange, strRangeResponses, , , InstallInfo.GetPath(False) & "Dolphin.chm", iHelpContext, 8)

        If TypeOf vSelection Is Excel.Range Then
            If IsNothing(vSelection) Then Throw New Exception("Nothing selected.")
        Else
            'User pressed CANCEL
            Throw New Exception("No range selected")
        End If
        vRespondentsSelection = vSelection

        ' Preferences are saved only when the user asked for it and the workbook is writable. The
        ' hidden sheet is created here on demand when the earlier lookup failed.
        If MyApp.chkSaveChoice.Checked And Not bReadOnly Then

            CurrCellRange = New PricingAnalysis.SavedPreferences()

            If bDelete Then

                'Insert the hidden worksheet into the workbook.
                Trace.WriteLine("    Adding worksheet for hidden sheet " & Now.ToString("H:mm:ss:ffff"))
                Trace.Flush()
                ' Inserted into the source workbook, then named and hidden so that later runs find
                ' it by HiddenSheetName.
                hiddenWorksheet = blankWorkbook.Worksheets.Add()
                Trace.WriteLine("    Added worksheet for hidden sheet " & Now.ToString("H:mm:ss:ffff"))
                Trace.Flush()

                hiddenWorksheet.Name = HiddenSheetName

                hiddenWorksheet.Visible = Excel.XlSheetVisibility.xlSheetHidden
                Trace.WriteLine("    Modified worksheet for hidden sheet " & Now.ToString("H:mm:ss:ffff"))
                Trace.Flush()

                hiddenWorksheet.Columns("A:A").ColumnWidth = 2

            End If

            CurrCellRange.sLikelihoods = CStr(vLikelihoodSelection.AddressLocal(1, 1, Excel.XlReferenceStyle.xlA1, True, Nothing))
            ' The text up to the closing bracket (the workbook name) is dropped, and the bracket
            ' becomes a quote. The saved address is then rebuilt from the quoted sheet name and the
            ' cells, and it is offered as the InputBox default on the next run.
            CurrCellRange.sLikelihoods = CurrCellRange.sLikelihoods.Substring(CurrCellRange.sLikelihoods.IndexOf("]")).Replace("]", "'")
            ' Doubling apostrophes keeps a sheet name valid inside the quotes. Example: a sheet
            ' named Q1's Data gives 'Q1''s Data'!$B$2:$F$3.
            CurrCellRange.sLikelihoods = "'" & CStr(vLikelihoodSelection.Worksheet.Name).Replace("'", "''") & "'!" & CStr(vLikelihoodSelection.Address)

            CurrCellRange.sResponses = vRespondentsSelection.AddressLocal(1, 1, Excel.XlReferenceStyle.xlA1, True, Nothing)
            CurrCellRange.sResponses = CurrCellRange.sResponses.Substring(CurrCellRange.sResponses.IndexOf("]")).Replace("]", "'")
            CurrCellRange.sResponses = "'" & CStr(vRespondentsSelection.Worksheet.Name).Replace("'", "''") & "'!" & CStr(vRespondentsSelection.Address)
            CurrCellRange.bRespondentIDs = MyApp.chkRespondentIDs.Checked

            ' Overwrites B2:C4 of the hidden sheet with the new ranges and ID flag.
            WriteCellRanges(hiddenWorksheet, CurrCellRange)
        End If
        ' lMaxRow counts respondent rows below the price row, and lPriceLevels excludes the ID
        ' column. Example: a 21x7 grid with IDs gives 20 respondents and 6 prices.
        lScaleOptions = vLikelihoodSelection.Columns.Count
        lMaxRow = vRespondentsSelection.Rows.Count - 1            'The number of rows, minus the row with price levels.
        lPriceLevels = vRespondentsSelection.Columns.Count - iIDColumns

        ' Both reads return 1-based 2D arrays. oScale(1, j) is scale option j and oScale(2, j) is
        ' its probability. oResponses(1, c) holds prices, and rows 2 and below hold the answers.
        oScale = vLikelihoodSelection.Value
        oResponses = vRespondentsSelection.Value
        ' Index 0 of these arrays is not used. After the loops, dLikelihoods(k) is the count of
        ' numeric answers at price k, dRevenues(k) is their mean mapped probability, and
        ' dOptSolnRevenue(k) is that mean times price k.
        ReDim dLikelihoods(lPriceLevels)
        ReDim dRevenues(lPriceLevels)
        ReDim dOptSolnRevenue(lPriceLevels)

        'Sum and average the answers.
        For iPrice = 1 To lPriceLevels
            For lLoop = 1 To lMaxRow
                ' Each numeric answer is used as a column position in the scale, not matched
                ' against the option labels, and the cell is overwritten in place by its
                ' probability. Example: answer 4 with probabilities 0, 0, 10%, 20%, 50% becomes
                ' 0.2. An answer that rounds outside 1 to the scale width raises an index error.
                ' Non-numeric cells are skipped and not counted.
                If IsNumeric(oResponses(lLoop + 1, iIDColumns + iPrice)) Then
                    dLikelihoods(iPrice) += 1
                    oResponses(lLoop + 1, iIDColumns + iPrice) = oScale(2, CInt(oResponses(lLoop + 1, iIDColumns + iPrice)))
                    dRevenues(iPrice) += oResponses(lLoop + 1, iIDColumns + iPrice)

                End If
            Next
        Next
        ' Collects the highest mean probability across all prices, which later seeds the ceiling
        ' parameter.
        dOptimalProbability = 0.0#

        'Average the answers for Likelihood
        For iPrice = 1 To lPriceLevels
            ' A price with no numeric answers gives 0 / 0, which is NaN for Doubles. Example:
            ' answers mapped to 0.2, 0.5 and 0.5 give a mean of 0.4, and at price 30 the observed
            ' revenue is 12.
            dRevenues(iPrice) /= dLikelihoods(iPrice)
            If dRevenues(iPrice) > dOptimalProbability Then
                dOptimalProbability = dRevenues(iPrice)
            End If
            'Multiply the revenues
            dOptSolnRevenue(iPrice) = dRevenues(iPrice) * oResponses(1, iPrice + iIDColumns)
        Next
        ' dCoeff receives the fitted vector. Index 0 is passed to PriceFunc as the intercept, 1 as
        ' the slope and 2 as the ceiling.
        ReDim dCoeff(2)
        oc = New BeGradOpt

        'Pieces for the revenue model.
        ReDim liOptimizeFuncValues(2)
        ReDim btOptimizeFuncValues(2)
        dC = 15.0#
        dB = -dOptimalProbability
        liOptimizeFuncValues(0) = dC
        liOptimizeFuncValues(1) = dB
        liOptimizeFuncValues(2) = dOptimalProbability
        btOptimizeFuncValues(0) = 10000.0#
        btOptimizeFuncValues(1) = 10000.0#
        btOptimizeFuncValues(2) = 10000.0#

        'Now the model for the revenues
        ReDim dResponses(lPriceLevels, 1)
        Dim dConstraints(,) As Double = {{0.0#, 0.0#}, {0.0#, 0.0#}}

        'Prepare dResponses -- the X Y coords of the observed data.
        dResponses(0, 0) = dOptimalProbability
        ' Row 0 is a header: PriceSum reads column 1 as the number of levels. Rows 1 to n hold
        ' each tested price and its mean probability. Example with 4 prices: row 0 is (0.6, 4) and
        ' row 1 is (10, 0.6).
        dResponses(0, 1) = lPriceLevels
        For lLoop = 1 To lPriceLevels
            dResponses(lLoop, 0) = oResponses(1, iIDColumns + lLoop)
            dResponses(lLoop, 1) = dRevenues(lLoop)
        Next

        'Initialize the optimization function
        lNumObservations = 5000000
        oAmebsa = New Amebsa
        lNumObservations = 500000

        ' Three fitted parameters need four simplex vertices, hence rows 0 to 3 of liStraightF1
        ' and entries 0 to 3 of liFunctionF1. dMaxLikelihood starts high so that the loop keeps
        ' the lowest starting cost.
        lNumSVert = 3
        ReDim liStraightF1(lNumSVert + 1, lNumSVert)
        ReDim liFunctionF1(lNumSVert + 1)
        ReDim liSingleVertexStartF1(lNumSVert) 'Redim the starting values
        dMaxLikelihood = 100000000.0#

        'Initialize the starting vertices for the function
        For lLoop = 0 To lNumSVert
            ' Vertex k uses the price of level k+1 as intercept, -k/(k+1) as slope (0, -0.5,
            ' -0.667, -0.75), and the ceiling offset by (k - 1.5)/3 (-0.5, -0.167, +0.167, +0.5).
            ' Because the intercepts come from price columns 1 to 4, the responses grid needs at
            ' least four price levels.
            liStraightF1(lLoop, 0) = oResponses(1, iIDColumns + lLoop + 1)
            liStraightF1(lLoop, 1) = -lLoop / (lLoop + 1)  'Price should decrease with increasing likelihood of purchase

            'Very dependent on the ceiling, so this is where the simplexes will be the weakest,
            'as far as convergence is concerned.
            liStraightF1(lLoop, 2) = dOptimalProbability + (lLoop - lNumSVert / 2) / lNumSVert

            liSingleVertexStartF1(0) = liStraightF1(lLoop, 0)
            liSingleVertexStartF1(1) = liStraightF1(lLoop, 1)
            liSingleVertexStartF1(2) = liStraightF1(lLoop, 2)
            ' Each vertex is copied into a three-element buffer so PriceSum sees a single
            ' parameter vector. Its cost is stored beside the vertex for amebsa.
            liFunctionF1(lLoop) = PriceSum(liSingleVertexStartF1, dResponses, dConstraints)

            If liFunctionF1(lLoop) < dMaxLikelihood Then
                dMaxLikelihood = liFunctionF1(lLoop)
            End If
        Next

        'Find the solution
        oAmebsa.amebsa(AddressOf PriceSum, dResponses, dConstraints, 3, liStraightF1, liFunctionF1, dCoeff, dMaxLikelihood, lNumObservations, (10.0 ^ -30), 0.0#, 1)

        'Pull out the coefficients of the problem
        dC = dCoeff(0)
        ' The fitted intercept, slope and ceiling are read back from dCoeff and replace the seeds
        ' used above.
        dB = dCoeff(1)
        dOptimalProbability = dCoeff(2)

        ' Recomputing the cost at the fitted vector ensures the SSE shown in the parameters table
        ' belongs to the coefficients displayed next to it.
        dMaxLikelihood = PriceSum(dCoeff, dResponses, dConstraints)

        'Add a workbook and delete all worksheets beyond the first one.
        Trace.WriteLine("    About to add workbook " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        Try
            ' The report goes into a fresh workbook. The source workbook is only touched by the
            ' hidden preferences sheet.
            wbkDupWorkbook = appObj.Workbooks.Add()
        Catch ex As Exception
            Trace.WriteLine("    Failed adding workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
            wbkDupWorkbook = Nothing
        End Try

        Trace.WriteLine("    Added workbook " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        ' Deleting from the highest index down keeps the remaining indexes valid, leaving only
        ' sheet 1.
        For lLoop = wbkDupWorkbook.Worksheets.Count To 2 Step -1
            wbkDupWorkbook.Worksheets(lLoop).Delete()
        Next

        wksDupDataSheet = wbkDupWorkbook.Sheets(1)
        Trace.WriteLine("    Found worksheet for Analysis " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        wksDupDataSheet.Name = "Pricing Analysis"
        Trace.WriteLine("    Modified worksheet for Analaysis " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        wksDupDataSheet.Columns("A:A").ColumnWidth = 2
        wksDupDataSheet.Columns("B:B").ColumnWidth = 22


        itemp = 2

        ' Observed table: title block at row 2, then prices, mean likelihoods and observed
        ' revenues in rows 4 to 6, from column C. Both charts later read rows 4 to 6 by fixed row
        ' number.
        FormatGrid(wksDupDataSheet, itemp, 2, 2, lPriceLevels, "Respondents' Answers", "Likelihood of Purchase and expected Revenues for all tested Price Levels, obtained directly from respondents' answers.", 0, "Price Levels", Nothing)

        'The respondents' answers
        ReDim myarr1(2, lPriceLevels)

        ' iIDOffset is -1 without IDs, so 1 + lLoop + iIDOffset equals iIDColumns + lLoop in both
        ' cases and points at price column lLoop.
        iIDOffset = 0
        If Not sRespondentIDs Then
            iIDOffset = -1
        End If
        myarr1(0, 0) = "Price Levels"
        myarr1(1, 0) = "Likelihood of Purchase"
        myarr1(2, 0) = "Expected Revenues"
        For lLoop = 1 To lPriceLevels
            myarr1(0, lLoop) = oResponses(1, 1 + lLoop + iIDOffset)
            myarr1(1, lLoop) = dRevenues(lLoop)
            myarr1(2, lLoop) = dOptSolnRevenue(lLoop)
        Next
        oRange = appObj.Range(wksDupDataSheet.Cells(itemp + 2, 2), wksDupDataSheet.Cells(itemp + 4, 2 + lPriceLevels))
        oRange.Value = myarr1
        ' Only the value cells from column C are centred. Row 5 gets percent style and row 6 two
        ' decimals.
        oRange = appObj.Range(wksDupDataSheet.Cells(itemp + 2, 3), wksDupDataSheet.Cells(itemp + 4, 2 + lPriceLevels))
        oRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        oRange = appObj.Range(wksDupDataSheet.Cells(itemp + 3, 3), wksDupDataSheet.Cells(itemp + 3, 2 + lPriceLevels))
        oRange.Style = "Percent"
        oRange = appObj.Range(wksDupDataSheet.Cells(itemp + 4, 3), wksDupDataSheet.Cells(itemp + 4, 2 + lPriceLevels))
        oRange.NumberFormat = "0.00"

        'Increment itemp
        itemp += 7
        ' Predicted table: title at row 9, with one extra column for the optimum. After itemp += 1
        ' below, its data rows are 12 to 14. The charts read the optimum from rows 12, 13 and 14
        ' of column 3 + lPriceLevels, so these offsets must stay in step with those fixed cells.
        FormatGrid(wksDupDataSheet, itemp, 2, 2, lPriceLevels + 1, "Model Predictions", "Likelihood of purchase and expected revenues for all tested price levels, obtained from model predictions.", 1, "Price Levels", Nothing)

        wksDupDataSheet.Cells(itemp + 2, 2).Value = "The last Price Level (in yellow) is the one that maximizes expected Revenues (within the tested range)."
        itemp += 1

        ReDim myarr1(2, lPriceLevels + 1)
        myarr1(0, 0) = "Price Levels"
        myarr1(1, 0) = "Likelihood of Purchase"
        myarr1(2, 0) = "Expected Revenues"
        For lLoop = 1 To lPriceLevels
            ' Model values at the tested prices come from the fitted coefficients; revenue is
            ' price times predicted probability.
            dPrice = oResponses(1, 1 + lLoop + iIDOffset)
            dProbability = PriceFunc(dC, dB, dOptimalProbability, dPrice)
            myarr1(0, lLoop) = dPrice
            myarr1(1, lLoop) = dProbability
            myarr1(2, lLoop) = dPrice * dProbability
        Next
        oRange = appObj.Range(wksDupDataSheet.Cells(itemp + 2, 2), wksDupDataSheet.Cells(itemp + 4, 2 + lPriceLevels))
        oRange.Value = myarr1
        oRange = appObj.Range(wksDupDataSheet.Cells(itemp + 2, 3), wksDupDataSheet.Cells(itemp + 4, 2 + lPriceLevels))
        oRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        oRange = appObj.Range(wksDupDataSheet.Cells(itemp + 3, 3), wksDupDataSheet.Cells(itemp + 3, 3 + lPriceLevels))
        oRange.Style = "Percent"
        oRange = appObj.Range(wksDupDataSheet.Cells(itemp + 4, 3), wksDupDataSheet.Cells(itemp + 4, 3 + lPriceLevels))
        oRange.NumberFormat = "0.00"

        ReDim myarr1(2, 0)
        ' Row 10 is kept so the optimum column, highlighted here, can be filled after the fine
        ' price sweep below has found it.
        iLastDataSheetRow = itemp
        'The optimal solution column
        oRange = appObj.Range(wksDupDataSheet.Cells(itemp + 3, 3 + lPriceLevels), wksDupDataSheet.Cells(itemp + 4, 3 + lPriceLevels))
        oRange.Interior.Color = RGB(255, 255, 0)
        oRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        oRange = appObj.Range(wksDupDataSheet.Cells(itemp + 2, 3 + lPriceLevels), wksDupDataSheet.Cells(itemp + 2, 3 + lPriceLevels))
        oRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        oRange.NumberFormat = "0.000"

        'Model Parameter Display
        itemp += 7
        ' Parameter table at rows 19 to 23, columns B and C: a header row, then intercept, slope,
        ' ceiling and the SSE from PriceSum.
        FormatGrid(wksDupDataSheet, itemp, 2, 4, 1, "Model Parameters", "Intercept, slope and ceiling (maxium purchase probability) for the pricing model.", 0, "Intercept", Nothing)
        ReDim myarr1(4, 1)

        myarr1(0, 0) = "Parameter"
        myarr1(1, 0) = "Intercept"
        myarr1(2, 0) = "Slope"
        myarr1(3, 0) = "Ceiling (max. prob.)"
        myarr1(4, 0) = "SSE"

        myarr1(0, 1) = "Value"
        myarr1(1, 1) = dC
        myarr1(2, 1) = dB
        myarr1(3, 1) = dOptimalProbability
        myarr1(4, 1) = dMaxLikelihood

        oRange = appObj.Range(wksDupDataSheet.Cells(itemp + 2, 2), wksDupDataSheet.Cells(itemp + 6, 3))
        oRange.Value = myarr1
        oRange.Font.Bold = False
        oRange = appObj.Range(wksDupDataSheet.Cells(itemp + 2, 2), wksDupDataSheet.Cells(itemp + 2, 3))
        oRange.Font.Bold = True
        oRange = appObj.Range(wksDupDataSheet.Cells(itemp + 3, 2), wksDupDataSheet.Cells(itemp + 6, 2))
        oRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
        oRange = appObj.Range(wksDupDataSheet.Cells(itemp + 3, 3), wksDupDataSheet.Cells(itemp + 6, 3))
        oRange.Interior.Pattern = Excel.XlPattern.xlPatternNone
        oRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        oRange.NumberFormat = "0.000"

        'Hidden sheet with the chart data.
        wksChartData = wbkDupWorkbook.Sheets.Add(After:=wksDupDataSheet)
        ' A hidden sheet holds the dense model curve so the charts can draw a smooth line without
        ' it showing in the report.
        wksChartData.Name = "Pricing Chart Data"

        wksChartData.Visible = Excel.XlSheetVisibility.xlSheetHidden

        'The predicted values of likelihood and revenue over the tested price range
        dPriceMax = oResponses(1, iIDColumns + lPriceLevels)
        ' The sweep runs from the first price column to the last. If the last price is lower than
        ' the first, the step is negative and the sweep runs downward over the same interval.
        dPriceMin = oResponses(1, iIDColumns + 1)

        iNumDataPts = 3001
        ' 3001 points give 3000 equal steps. Example: prices 10 to 40 give a step of 30 / 3000 =
        ' 0.01.
        dPriceStep = (dPriceMax - dPriceMin) / (iNumDataPts - 1)
        itemp = 2
        ReDim oPredictions(iNumDataPts, 2)

        oPredictions(0, 0) = "Price"
        oPredictions(0, 1) = "#"
        oPredictions(0, 2) = "$"

        For lLoop = 1 To iNumDataPts
            dPrice = dPriceMin + dPriceStep * (lLoop - 1)
            dProbability = PriceFunc(dC, dB, dOptimalProbability, dPrice)
            oPredictions(lLoop, 0) = dPrice
            oPredictions(lLoop, 1) = dProbability
            oPredictions(lLoop, 2) = dPrice * dProbability

            ' The best revenue is tracked with a strict comparison, so on ties the first price
            ' reached is kept.
            If lLoop = 1 Then
                dOptimalPrice = dPrice
                dOptimalLikelihood = dProbability
                dOptimalRevenue = dPrice * dProbability
            Else
                If dOptimalRevenue < dPrice * dProbability Then
                    dOptimalPrice = dPrice
                    dOptimalLikelihood = dProbability
                    dOptimalRevenue = dPrice * dProbability
                End If
            End If
        Next

        ' Prediction grid: header at row 4 and 3001 data rows in rows 5 to 3005, with price in
        ' column B, probability in C and revenue in D. The chart ranges below hard-code rows 5 to
        ' 4 + iNumDataPts.
        FormatGrid(wksChartData, itemp, 2, iNumDataPts, 2, "Predictions", "", 0, "Price", Nothing)
        itemp += 2
        oRange = wksChartData.Range(wksChartData.Cells(itemp, 2), wksChartData.Cells(itemp + iNumDataPts, 4))
        oRange.Value = oPredictions
        ' myarr1 still has the 5x2 shape of the parameter table. Only its first three column-0
        ' cells are overwritten, and the 3x1 target range takes just those: optimal price,
        ' likelihood and revenue in rows 12 to 14.
        myarr1(0, 0) = dOptimalPrice
        myarr1(1, 0) = dOptimalLikelihood
        myarr1(2, 0) = dOptimalRevenue
        oRange = appObj.Range(wksDupDataSheet.Cells(iLastDataSheetRow + 2, 3 + lPriceLevels), wksDupDataSheet.Cells(iLastDataSheetRow + 4, 3 + lPriceLevels))
        oRange.Value = myarr1

        'Revenues chart
        chtRevenue = appObj.Charts.Add(After:=wksDupDataSheet)
        ' Revenue chart source is rows 4 to 6 of the analysis sheet, plotted by rows. The code
        ' styles series 2 as the observed revenues and deletes series 1, leaving revenue points
        ' against price.
        rngPieces = wksDupDataSheet.Range(wksDupDataSheet.Cells(4, 3), wksDupDataSheet.Cells(6, 2 + lPriceLevels))
        chtRevenue.ChartWizard(Source:=rngPieces, Gallery:=Excel.XlChartType.xlXYScatter, PlotBy:=Excel.XlRowCol.xlRows, Title:="Revenues")
        chtRevenue.ChartType = Excel.XlChartType.xlXYScatter
        chtRevenue.Name = "Revenues"
        With chtRevenue
            .HasTitle = True
            .ChartTitle.Characters.Text = "Revenues"
            .Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).HasTitle = True
            .Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).AxisTitle.Characters.Text = "Price"
            .Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).HasTitle = True
            .Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).AxisTitle.Characters.Text = "Revenues"
            .Axes(Excel.XlAxisType.xlCategory).HasMajorGridlines = False
        End With

        ' Formatting failures are traced and skipped, so a charting problem does not stop the rest
        ' of the report.
        Try
            chtRevenue.SetSourceData(rngPieces, Excel.XlRowCol.xlRows)
            chtRevenue.SeriesCollection(2).Name = "Observations"
            With chtRevenue.SeriesCollection(2)
                .MarkerBackgroundColorIndex = 3
                .MarkerForegroundColorIndex = 9
                .MarkerStyle = Excel.XlMarkerStyle.xlMarkerStyleDiamond
                .Smooth = False
                .MarkerSize = 7
                .Shadow = False
            End With
            chtRevenue.SeriesCollection(1).Delete()
        Catch ex As Exception
            Trace.WriteLine("PARALC0100:  " & ex.Message)
        End Try

        'Mark the model
        scSeries = chtRevenue.SeriesCollection.NewSeries
        ' The model curve takes prices from column B and revenues from column D of the hidden
        ' sheet.
        rngPriceSeries = appObj.Range(wksChartData.Cells(5, 2), wksChartData.Cells(4 + iNumDataPts, 2))
        rngModelSeries = appObj.Range(wksChartData.Cells(5, 4), wksChartData.Cells(4 + iNumDataPts, 4))

        chtRevenue.PlotArea.Interior.ColorIndex = Excel.XlColorIndex.xlColorIndexNone

        Try
            scSeries.Name = "Model"
            scSeries.Values = RangeToSeries(rngModelSeries)
            scSeries.XValues = RangeToSeries(rngPriceSeries)

            scSeries.Border.LineStyle = Excel.XlLineStyle.xlContinuous
            scSeries.Border.ColorIndex = 5
            scSeries.Border.Weight = Excel.XlBorderWeight.xlThin
            scSeries.MarkerStyle = Excel.XlMarkerStyle.xlMarkerStyleNone
            scSeries.Smooth = True
            scSeries.Format.Line.Style = Microsoft.Office.Core.MsoLineStyle.msoLineSingle
            scSeries.MarkerStyle = Excel.XlMarkerStyle.xlMarkerStyleNone
        Catch ex As Exception
            Trace.WriteLine("PARALC0200:  " & ex.Message)
        End Try

        'Mark the optimal solution
        Trace.WriteLine("PARALC0201:  ")
        scSeries = chtRevenue.SeriesCollection.NewSeries
        scSeries.Name = "Optimal solution"
        ' Row 12 and row 14 of the optimum column hold the optimal price and its revenue, written
        ' after the sweep.
        rngOptPrice = wksDupDataSheet.Cells(12, 3 + lPriceLevels)
        rngOptValue = wksDupDataSheet.Cells(14, 3 + lPriceLevels)

        Try
            scSeries.XValues = RangeToSeries(rngOptPrice)
            scSeries.Values = RangeToSeries(rngOptValue)

            scSeries.MarkerSize = 16
            scSeries.MarkerStyle = Excel.XlMarkerStyle.xlMarkerStyleCircle

            scSeries.MarkerForegroundColor = RGB(0, 255, 0)
            scSeries.Format.Fill.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
            scSeries.Format.Fill.ForeColor.ObjectThemeColor = Microsoft.Office.Core.MsoThemeColorIndex.msoThemeColorAccent1
            scSeries.Format.Fill.ForeColor.TintAndShade = 0.0#
            scSeries.Format.Fill.Solid()
            scSeries.Format.Fill.ForeColor.RGB = RGB(146, 208, 80)
            scSeries.Format.Fill.Transparency = 0.5
            scSeries.Format.Line.ForeColor.TintAndShade = 0.0#
            scSeries.Format.Line.ForeColor.RGB = RGB(146, 208, 80)
            scSeries.Format.Line.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
            scSeries.Format.Line.Weight = 3.0#
            scSeries.Border.LineStyle = Excel.XlLineStyle.xlLineStyleNone
        Catch ex As Exception
            Trace.WriteLine("PARALC0500:  " & ex.Message)
        End Try

        'Likelihood chart
        chtLikelihood = appObj.Charts.Add(After:=wksDupDataSheet)
        ' Also added after the analysis sheet, so this chart lands before the revenue chart. Its
        ' single starting series is then pointed explicitly at prices in row 4 and mean
        ' likelihoods in row 5.
        rngObsPrices = appObj.Range(wksDupDataSheet.Cells(4, 3), wksDupDataSheet.Cells(5, 2 + lPriceLevels))
        chtLikelihood.ChartWizard(Source:=rngObsPrices, Gallery:=Excel.XlChartType.xlXYScatter, PlotBy:=Excel.XlRowCol.xlRows, Title:="Likelihood of purchase")
        chtLikelihood.Name = "Likelihood of Purchase"
        Trace.WriteLine("PARALC0503:  ")
        chtLikelihood.ChartType = Excel.XlChartType.xlXYScatter
        With chtLikelihood
            .HasTitle = True
            .ChartTitle.Characters.Text = "Likelihood of Purchase"
            .Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).HasTitle = True
            .Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).AxisTitle.Characters.Text = "Price"
            .Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).HasTitle = True
            .Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).AxisTitle.Characters.Text = "Likelihood of Purchase"
            .Axes(Excel.XlAxisType.xlCategory).HasMajorGridlines = False
        End With

        Trace.WriteLine("PARALC0510:  ")
        chtLikelihood.SetSourceData(rngObsPrices, Excel.XlRowCol.xlRows)
        scSeries = chtLikelihood.SeriesCollection(1)

        chtLikelihood.PlotArea.Interior.ColorIndex = Excel.XlColorIndex.xlColorIndexNone

        rngObsPrices = wksDupDataSheet.Range(wksDupDataSheet.Cells(4, 3), wksDupDataSheet.Cells(4, 2 + lPriceLevels))
        rngObsValues = wksDupDataSheet.Range(wksDupDataSheet.Cells(5, 3), wksDupDataSheet.Cells(5, 2 + lPriceLevels))
        With scSeries
            .Name = "Observations"
            .XValues = RangeToSeries(rngObsPrices)
            .Values = RangeToSeries(rngObsValues)
            .MarkerBackgroundColorIndex = 3
            .MarkerForegroundColorIndex = 9
            .MarkerStyle = Excel.XlMarkerStyle.xlMarkerStyleDiamond
            .Smooth = False
            .MarkerSize = 7
            .Shadow = False
        End With
        Trace.WriteLine("PARALC0535:  ")

        ' The new series becomes SeriesCollection(2), which the next block names and fills from
        ' column C of the hidden sheet.
        Try
            scSeries = chtLikelihood.SeriesCollection.NewSeries
            rngPriceSeries = appObj.Range(wksChartData.Cells(5, 2), wksChartData.Cells(4 + iNumDataPts, 2))
            rngModelSeries = appObj.Range(wksChartData.Cells(5, 3), wksChartData.Cells(4 + iNumDataPts, 3))

            scSeries.Border.LineStyle = Excel.XlLineStyle.xlContinuous
            scSeries.Border.ColorIndex = 5
            scSeries.Border.Weight = Excel.XlBorderWeight.xlThin
            scSeries.MarkerStyle = Excel.XlMarkerStyle.xlMarkerStyleNone
            scSeries.Smooth = True
            scSeries.Format.Line.Style = Microsoft.Office.Core.MsoLineStyle.msoLineSingle
            scSeries.MarkerStyle = Excel.XlMarkerStyle.xlMarkerStyleNone
        Catch ex As Exception
            Trace.WriteLine(ex.Message)
        End Try

        Try
            chtLikelihood.SeriesCollection(2).Name = "Model"
            chtLikelihood.SeriesCollection(2).Values = RangeToSeries(rngModelSeries)
            chtLikelihood.SeriesCollection(2).XValues = RangeToSeries(rngPriceSeries)
        Catch ex As Exception
            Trace.WriteLine(ex.Message)
        End Try

        'Mark the optimal solution
        scSeries = chtLikelihood.SeriesCollection.NewSeries
        scSeries.Name = "Optimal solution"
        ' Row 13 holds the optimal likelihood, the y value for this chart.
        rngOptPrice = wksDupDataSheet.Cells(12, 3 + lPriceLevels)
        rngOptValue = wksDupDataSheet.Cells(13, 3 + lPriceLevels)
        Trace.WriteLine("PARALC0950:  ")

        Try
            scSeries.Values = RangeToSeries(rngOptValue)
            scSeries.XValues = RangeToSeries(rngOptPrice)

            scSeries.MarkerSize = 16
            scSeries.MarkerStyle = Excel.XlMarkerStyle.xlMarkerStyleCircle

            scSeries.MarkerForegroundColor = RGB(0, 255, 0)
            scSeries.Format.Fill.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
            scSeries.Format.Fill.ForeColor.ObjectThemeColor = Microsoft.Office.Core.MsoThemeColorIndex.msoThemeColorAccent1
            scSeries.Format.Fill.ForeColor.TintAndShade = 0.0#
            scSeries.Format.Fill.Solid()
            scSeries.Format.Fill.ForeColor.RGB = RGB(146, 208, 80)
            scSeries.Format.Fill.Transparency = 0.5
            scSeries.Format.Line.ForeColor.TintAndShade = 0.0#
            scSeries.Format.Line.ForeColor.RGB = RGB(146, 208, 80)
            scSeries.Format.Line.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
            scSeries.Format.Line.Weight = 3.0#
            scSeries.Border.LineStyle = Excel.XlLineStyle.xlLineStyleNone
        Catch ex As Exception
        End Try

        ' Adds a worksheet after the revenue chart; RecreateDataSheet turns it into the Data copy.
        oscNewSheet = CType(wbkDupWorkbook, Excel.Workbook).Sheets.Add(, chtRevenue)

        'Write out the values
        Me.RecreateDataSheet(applicationObject, oscNewSheet, vLikelihoodSelection, vRespondentsSelection, sRespondentIDs)

        'Activate the analysis sheet.
        wksDupDataSheet.Activate()

    End Sub
    ''' <summary>
    ''' Ceiling-scaled logistic curve. Example: intercept 2, slope -0.1 and ceiling 0.8 at price 20
    ''' give exp(0) = 1, so the result is 0.8 / 2 = 0.4. With a negative slope, probability falls as
    ''' price rises and never exceeds the ceiling.
    ''' </summary>
    Public Function PriceFunc(ByVal intercept As Double, ByVal slope As Double, ByVal maxProb As Double, ByVal Price As Double) As Double
        Return maxProb / (1.0# + Math.Exp(-(intercept + slope * Price)))
    End Function
    ''' <summary>
    ''' Cost that amebsa minimizes, also used for the reported SSE. values(0, 1) gives the number of
    ''' levels, rows 1 to n give price and observed mean, and the result is the sum of squared gaps.
    ''' params(0) is stored in dSlope and params(1) in dIntercept, but they are passed to PriceFunc
    ''' in that order, so params(0) still fills PriceFunc's intercept slot and params(1) its slope.
    ''' </summary>
    Public Function PriceSum(ByRef params() As Double, ByRef values(,) As Double, ByRef constraints(,) As Double) As Double
        'This version of the function does not use constraints on the parameters.
        'If you use constraints on the parameters, you should have an if statement
        'that routes to the correct PriceSum function if those are being used.
        'Variables
        Dim lNumLevels As Integer
        Dim dNumSq As Double
        Dim iloop As Integer    'A loop variable
        Dim dTemp As Double     'Temporary variable
        Dim dOptFunction As Double  'The function being optimized for price
        Dim dSlope As Double        'See functions below
        Dim dIntercept As Double
        Dim dMaxProb As Double 'The ceiling on purchase probability

        lNumLevels = values(0, 1)   'The number of price levels

        dMaxProb = params(2)
        dNumSq = 0.0#
        dSlope = params(0)
        dIntercept = params(1)

        For iloop = 1 To lNumLevels
            dOptFunction = PriceFunc(dSlope, dIntercept, dMaxProb, values(iloop, 0))

            'Now do the test
            dTemp = dOptFunction - values(iloop, 1)
            ' Example: a prediction of 0.45 against an observed 0.4 adds 0.0025.
            dNumSq += dTemp * dTemp
        Next iloop

        PriceSum = dNumSq 'Currently we are minimizing the sum of squares.  This is NOT a Log likelihood function.
    End Function
    ''' <summary>
    ''' Default probability for a scale option used by CreateTemplate. Levels at or below the
    ''' midpoint return 0 before any validation runs, so only upper levels are range-checked. For 5
    ''' levels the defaults are 0, 0, 0, 20%, 50%.
    ''' </summary>
    Private Function GetProbability(ByVal level As Integer, ByVal totalLevels As Integer) As Double
        'ABSTRACT:
        'This function takes the level index (1 to n) and returns a probability to be stored in the template.

        'Local Variable Declaration
        Dim dProbability As Double

        dProbability = 0.0#

        ' Example: with 4 levels the midpoint is 2.5, so levels 1 and 2 return 0.
        If level <= (totalLevels + 1.0#) / 2.0# Then
            Return 0.0#
        End If

        ' Only 3 to 7 total levels are accepted; each supported count has a row of upper-level
        ' values below.
        If totalLevels < 3 Then
            Throw New Exception("At least 3 total levels are required.")
        End If

        If totalLevels > 7 Then
            Throw New Exception("No more than 7 total levels are accepted.")
        End If

        If level < 1 Then
            Throw New Exception("The lowest level is 1.  Values of 0 or less are not accepted.")
        End If

        If level > totalLevels Then
            Throw New Exception("The level specified (" & level & ") is greater than the total number of levels specified (" & totalLevels & ").")
        End If

        Select Case totalLevels
            Case 3
                Select Case level
                    Case 3
                        Return 0.4
                End Select

            Case 4
                Select Case level
                    Case 3
                        Return 0.1
                    Case 4
                        Return 0.5
                End Select
            Case 5
                Select Case level
                    Case 4
                        Return 0.2
                    Case 5
                        Return 0.5
                End Select
            Case 6
                Select Case level
                    Case 4
                        Return 0.1
                    Case 5
                        Return 0.3
                    Case 6
                        Return 0.5
                End Select
            Case 7
                Select Case level
                    Case 5
                        Return 0.1
                    Case 6
                        Return 0.3
                    Case 7
                        Return 0.6
                End Select
            Case Else
                Throw New Exception("Uncaught exception on " & totalLevels & "levels")
        End Select

        Return dProbability
    End Function

    ''' <summary>
    ''' Builds a new workbook with a visible "Pricing Template" sheet, holding an editable scale and
    ''' an empty respondents grid sized from frmPricingTemplate, plus the hidden preferences sheet
    ''' pointing at those two areas. A later RunAnalysis on that workbook gets the ranges as
    ''' defaults. originalCulture supplies the currency symbol for the price row.
    ''' </summary>
    Sub CreateTemplate(ByRef applicationObject As Object, ByRef originalCulture As System.Globalization.CultureInfo)
        'ABSTRACT:
        'This sub creates the template for the pricing likelihood excel module.  It writes the range
        'variables to the hidden worksheet.

        'Local Variable Declaration
        Dim blankapp As New frmPricingTemplate
        Dim iLoop As Integer
        Dim iWSIndex As Integer          'The row the template is written to
        Dim iNumberFormat As Globalization.NumberFormatInfo
        Dim cLevel As Integer
        Dim iPriceLevels As Integer
        Dim cHeight As Integer
        Dim rngCurrent As Object
        Dim CurrMod2 As New PricingAnalysis.SavedPreferences
        Dim oscNewSheet As Object
        Dim dLikelihoods(,) As Object

        'This is where the template should start.
        iWSIndex = 2

        If blankapp.ShowDialog = System.Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If

        Trace.WriteLine("     Pricing Template:  Adding workbook")
        Trace.Flush()
        ' Extra default sheets are removed from the highest index down; if that fails, a sheet is
        ' added instead. The sheet held in hiddenWorksheet is the visible template, and the hidden
        ' one is oscNewSheet.
        Dim wbkDupWorkbook As Object = applicationObject.Workbooks.Add
        Trace.WriteLine("     Pricing Template:  Getting segmentation sheet")
        Trace.Flush()
        Dim hiddenWorksheet As Object

        Try
            For iLoop = wbkDupWorkbook.Worksheets.Count To 2 Step -1
                wbkDupWorkbook.Worksheets(iLoop).Delete()
            Next iLoop

            hiddenWorksheet = wbkDupWorkbook.Sheets(1)
        Catch ex As Exception
            hiddenWorksheet = wbkDupWorkbook.Sheets.Add
        End Try

        hiddenWorksheet.Name = "Pricing Template"
        oscNewSheet = wbkDupWorkbook.Worksheets.Add

        Trace.WriteLine("    Found worksheet for hidden sheet " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        oscNewSheet.Name = HiddenSheetName

        'The hidden sheet is not visible
        oscNewSheet.Visible = Excel.XlSheetVisibility.xlSheetHidden
        Trace.WriteLine("    Modified worksheet for hidden sheet " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        ' cHeight is the respondent count, iPriceLevels the number of price columns and cLevel the
        ' number of scale options, all taken from the dialog.
        cHeight = blankapp.respondents
        iPriceLevels = blankapp.priceLevels
        cLevel = blankapp.optionLevels

        'Set the column widths

        hiddenWorksheet.Columns("A:A").ColumnWidth = 2
        hiddenWorksheet.Columns("B:B").ColumnWidth = 24.78

        ' Three rows written from B4: an instruction line, scale options 1 to cLevel, and the
        ' default probabilities from GetProbability.
        ReDim dLikelihoods(2, cLevel + 1)

        FormatGrid(hiddenWorksheet, iWSIndex, 2, 1, cLevel, "Likelihood of Purchase Scale", _
        "Scale options (e.g., ""on a scale from 1 to 5"") and associated purchase probabilities.", 1, _
        "", "")
        dLikelihoods(0, 0) = "If you would like to override the system suggested values below, please enter the desired values in the appropriate cells in the Associated Probabilities row."
        dLikelihoods(1, 0) = "Scale Options"
        dLikelihoods(2, 0) = "Associated Probabilities"

        ' Example with 5 options: options 1 to 5 with probabilities 0, 0, 0, 0.2 and 0.5.
        For iLoop = 1 To cLevel
            dLikelihoods(1, iLoop) = iLoop
            dLikelihoods(2, iLoop) = GetProbability(iLoop, cLevel)
        Next

        iWSIndex += 2

        rngCurrent = applicationObject.Range(hiddenWorksheet.Cells(iWSIndex, 2), hiddenWorksheet.Cells(iWSIndex + 2, 3 + cLevel))
        rngCurrent.Value = dLikelihoods
        iWSIndex += 1

        ' iWSIndex is now 5, the options row, so row 6 is the probabilities row formatted as
        ' percent.
        rngCurrent = applicationObject.Range(hiddenWorksheet.Cells(iWSIndex + 1, 3), hiddenWorksheet.Cells(iWSIndex + 1, 3 + cLevel))
        rngCurrent.Style = "Percent"
        rngCurrent.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

        rngCurrent = applicationObject.Range(hiddenWorksheet.Cells(iWSIndex, 2), hiddenWorksheet.Cells(iWSIndex + 1, 2))
        rngCurrent.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
        rngCurrent.Font.Bold = True

        'Mark the likelihood scale range
        rngCurrent = applicationObject.Range(hiddenWorksheet.Cells(iWSIndex, 3), hiddenWorksheet.Cells(iWSIndex + 1, 2 + cLevel))
        ' The dashed border shows which cells RunAnalysis will read as the scale, and the same
        ' range is saved as its default address.
        rngCurrent.BorderAround(Excel.XlLineStyle.xlDash, Excel.XlBorderWeight.xlMedium)

        CurrMod2.sLikelihoods = rngCurrent.AddressLocal(1, 1, Excel.XlReferenceStyle.xlA1, True, Nothing)
        CurrMod2.sLikelihoods = CurrMod2.sLikelihoods.Substring(CurrMod2.sLikelihoods.IndexOf("]")).Replace("]", "'")
        ' The sheet name here is the fixed "Pricing Template", which contains no apostrophe, so it
        ' is quoted without doubling.
        CurrMod2.sLikelihoods = "'" & rngCurrent.Worksheet.Name & "'!" & rngCurrent.Address.ToString()

        ' Five header rows plus one per respondent, in column B: title, description, instruction,
        ' the corner label and Respondent 1 to n. iWSIndex moves to 9, the top of the respondents
        ' grid.
        ReDim dLikelihoods(4 + cHeight, 1)
        iWSIndex += 4

        FormatGrid(hiddenWorksheet, iWSIndex, 2, cHeight, iPriceLevels, "Respondent Data", _
        "Purchase likelihood obtained for each price level from each respondent.", 1, _
        "Respondents", "Price Levels")

        iNumberFormat = originalCulture.NumberFormat

        Dim sb As Text.StringBuilder = New System.Text.StringBuilder()

        sb.AppendFormat("The currency symbol for '{0}' is '{1}'", originalCulture.DisplayName, iNumberFormat.CurrencySymbol)

        Trace.WriteLine(sb.ToString)
        ' Accounting format with the culture's currency symbol put in place of $. For a culture
        ' whose symbol is €, prices show as €-prefixed amounts with two decimals.
        Dim numberFormat As String = "_($* #,##0.00_);_($* (#,##0.00);_($* ""-""_);_(@_)"
        numberFormat = numberFormat.Replace("$", iNumberFormat.CurrencySymbol)

        'The price levels row
        rngCurrent = applicationObject.Range(hiddenWorksheet.Cells(iWSIndex + 3, 3), hiddenWorksheet.Cells(iWSIndex + 3, 2 + iPriceLevels))
        ' Row 12 holds the price levels, set to 0 for the user to overwrite.
        rngCurrent.Value = 0
        rngCurrent.NumberFormat = numberFormat

        'Write the Respondent Data's text.
        dLikelihoods(0, 0) = "Respondent Data"
        dLikelihoods(1, 0) = "Purchase likelihood obtained for each price level from each respondent."
        dLikelihoods(2, 0) = srRespondentsMatrixLine2
        dLikelihoods(3, 0) = "Respondents / Price Levels"

        For iLoop = 1 To cHeight
            dLikelihoods(3 + iLoop, 0) = "Respondent " & iLoop
        Next

        rngCurrent = applicationObject.Range(hiddenWorksheet.Cells(iWSIndex, 2), hiddenWorksheet.Cells(iWSIndex + 4 + cHeight, 2))
        rngCurrent.Value = dLikelihoods

        'Mark the respondents' data range
        rngCurrent = applicationObject.Range(hiddenWorksheet.Cells(iWSIndex + 3, 2), hiddenWorksheet.Cells(iWSIndex + 3 + cHeight, 2 + iPriceLevels))
        ' The saved responses range covers the corner cell and ID column B as well as the price
        ' row. That layout is why the flag below records IDs as present.
        rngCurrent.BorderAround(Excel.XlLineStyle.xlDash, Excel.XlBorderWeight.xlMedium)

        CurrMod2.sResponses = rngCurrent.AddressLocal(1, 1, Excel.XlReferenceStyle.xlA1, True, Nothing)
        CurrMod2.sResponses = CurrMod2.sResponses.Substring(CurrMod2.sResponses.IndexOf("]")).Replace("]", "'")
        CurrMod2.sResponses = "'" & rngCurrent.Worksheet.Name & "'!" & rngCurrent.Address.ToString()

        'Now write out the Respondent IDs Truth value to the spreadsheet
        CurrMod2.bRespondentIDs = True

        'Write the cell ranges
        WriteCellRanges(oscNewSheet, CurrMod2)
    End Sub


    ''' <summary>
    ''' Writes three label/value pairs to B2:C4 of the given sheet, replacing any earlier ones. Each
    ''' address gets a leading apostrophe so Excel keeps it as text: ''Data'!$B$2 is stored as the
    ''' cell text 'Data'!$B$2 and is not parsed. The ID flag is stored as a Boolean cell.
    ''' RunAnalysis finds all three by label with Cells.Find.
    ''' </summary>
    Private Sub WriteCellRanges(ByVal CurrWorksheet As Excel.Worksheet, ByVal CurrCellRange As PricingAnalysis.SavedPreferences)

        'ABSTRACT:
        'This subroutine saves the information about a pricing module.  This information will later
        'be used to populate the modeling objects.

        Dim lWhichRow As Integer         'The row in which the sheet name is to be written
        Dim lColumn As Integer           'The column in which the sheet name is to be written
        Dim dCellArray(2, 1) As Object
        Dim dCellCurrent As Object

        Trace.WriteLine("    Writing cell ranges in the hidden worksheet " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        lWhichRow = 0
        lColumn = 0

        dCellCurrent = CurrWorksheet.Range("B2")

        dCellArray(0, 0) = srLikelihood
        dCellArray(0, 1) = "'" & CurrCellRange.sLikelihoods
        dCellArray(1, 0) = srResponses
        dCellArray(1, 1) = "'" & CurrCellRange.sResponses
        dCellArray(2, 0) = srRespondentIDs
        dCellArray(2, 1) = CurrCellRange.bRespondentIDs

        dCellCurrent = CurrWorksheet.Range("B2", "C4")
        dCellCurrent.Value = dCellArray

        Trace.WriteLine("    Written cell ranges in the hidden worksheet " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

    End Sub

    ''' <summary>
    ''' Carries one pair of range addresses and the ID flag from the point where ranges are chosen
    ''' to WriteCellRanges. The addresses are quoted and sheet-qualified, such as 'Pricing
    ''' Template'!$C$5:$G$6.
    ''' </summary>
    Public Class SavedPreferences   'Singular referring to the object
        Public sLikelihoods As String
        Public sResponses As String
        Public bRespondentIDs As Boolean
    End Class
End Class
