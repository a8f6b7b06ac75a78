' Runs a conjoint market simulation in Excel. It first fills the options dialog from settings kept
' on the workbook's hidden sheet and, after OK, can save the chosen options back there. It then
' asks, one InputBox at a time, for the study design, optional level constraints and revenue
' potentials, the partworths, the existing profiles, optional market shares and optional new
' profiles, checking each into the shared StudyDesign sd or into local arrays. RunMktShr runs
' twice: once for existing products alone, then for new or optimal products. The results are
' written to a new workbook as tables and then charts, and any cancel, exception or failed check
' ends the routine before that workbook is created.
Option Explicit On

Imports Microsoft.Office.Interop
Imports System.Diagnostics

Partial Public Class ConjointUtility

    Public Shared Sub RunAnalysis(ByVal applicationObject As Object, ByVal bDemo As Boolean) 'It was passed as an object so it would also work with Word.
        ' Every Exit Sub below leaves through this Using block, so the dialog is disposed whether
        ' the user cancels, a prompt throws or a check fails.
        Using frmAnalysis As New frmAnalysisOpts
        ' sd holds the study design, the level inclusion flags and the revenue potentials. Every
        ' later validator and both RunMktShr calls read it.
        Dim sd As New ConjointLib.StudyDesign
        Dim dStudyDesign As Object
        Dim wbNew As Object

        Dim dPartworths As Object
        Dim adPartworths(,) As Double = Nothing
        Dim asRespId() As String = Nothing
        Dim dExistProd As Object
        Dim dWithProd As Object = Nothing
        Dim adAlpha() As Single = Nothing
        Dim dRevenues As Object = Nothing 'used to read the incremental revenue Potential
        Dim dMarketShares As Object = Nothing
        Dim dMktShareOutput As Object

        Dim y As MktShr.ITYP
        Dim x3 As MktShr.IPRF
        Dim x1 As String
        Dim InputBoxPrompt As String
        Dim i As Integer

        Trace.WriteLine("    Conjoint:  Running Analysis")
        Trace.Flush()

        ' The hidden-sheet helpers take the active workbook as an Excel.Workbook. A negative
        ' stored base revenue is replaced by 100, so the dialog opens with a non-negative value.
        sd.m_BaseRevenue = ReadDoubleFromHiddenSheet(CType(applicationObject.ActiveWorkbook, Excel.Workbook), "BaseRevenue")
        If sd.m_BaseRevenue < 0 Then
            sd.m_BaseRevenue = 100
        End If
        ' The inclusion flag is stored as a number, and any value other than 1 leaves the checkbox
        ' cleared.
        If ReadNumberFromHiddenSheet(CType(applicationObject.ActiveWorkbook, Excel.Workbook), "inclusion") = 1 Then
            frmAnalysis.chkInclusion.Checked = True
        Else
            frmAnalysis.chkInclusion.Checked = False
        End If

        Dim numberFromSheet As Integer
        numberFromSheet = ReadNumberFromHiddenSheet(CType(applicationObject.ActiveWorkbook, Excel.Workbook), "optimize")

        ' Only a stored value greater than hiddenwsNoValue goes into tbOptimize, and anything else
        ' resets it to 0.
        If numberFromSheet > hiddenwsNoValue Then
            frmAnalysis.tbOptimize.Value = numberFromSheet
        Else
            frmAnalysis.tbOptimize.Value = 0
        End If

        Dim Opt_Based_On As Integer
        Opt_Based_On = ReadNumberFromHiddenSheet(CType(applicationObject.ActiveWorkbook, Excel.Workbook), "optimizebyrevenue")

        ' Any stored value other than 1 selects market-share optimization, so market shares are
        ' the default basis.
        If Opt_Based_On = 1 Then
            frmAnalysis.rbOptimizeRevenue.Checked = True
        Else
            frmAnalysis.rbOptimizeMarketShares.Checked = True
        End If

        ' The base revenue goes into both the form field and its text box. After OK it is read
        ' back from m_BaseRevenue, not from the text box.
        frmAnalysis.m_BaseRevenue = sd.m_BaseRevenue
        frmAnalysis.txtBaseRevenue.Text = sd.m_BaseRevenue.ToString()
        frmAnalysis.setApplicationObject(applicationObject)

        ' Cancelling stops here, before any setting is saved or any range is asked for.
        If (frmAnalysis.ShowDialog() <> System.Windows.Forms.DialogResult.OK) Then
            Exit Sub
        End If

        sd.m_BaseRevenue = frmAnalysis.m_BaseRevenue

        ' Option groups are stored by position. Simulation is 0, 1 or 2 for existing only, with
        ' new products and optimal products. The choice rule is 0 to 3 for first choice, share of
        ' preference, alpha rule and logit. Of these keys, this routine reads back only
        ' BaseRevenue, inclusion, optimize and optimizebyrevenue at its start.
        If frmAnalysis.chkSaveChoices.Checked Then
            If frmAnalysis.rbExistProdOnly.Checked Then
                WriteNumberToHiddenSheet(CType(applicationObject.ActiveWorkbook, Excel.Workbook), "analysis simulation", 0)
            ElseIf frmAnalysis.rbWithNewProds.Checked Then
                WriteNumberToHiddenSheet(CType(applicationObject.ActiveWorkbook, Excel.Workbook), "analysis simulation", 1)
            ElseIf frmAnalysis.rbOptimalProds.Checked Then
                WriteNumberToHiddenSheet(CType(applicationObject.ActiveWorkbook, Excel.Workbook), "analysis simulation", 2)
            End If

            If frmAnalysis.rbFirstChoice.Checked Then
                WriteNumberToHiddenSheet(CType(applicationObject.ActiveWorkbook, Excel.Workbook), "analysis choice rule", 0)
            ElseIf frmAnalysis.rbShareOfPref.Checked Then
                WriteNumberToHiddenSheet(CType(applicationObject.ActiveWorkbook, Excel.Workbook), "analysis choice rule", 1)
            ElseIf frmAnalysis.rbAlphaRule.Checked Then
                WriteNumberToHiddenSheet(CType(applicationObject.ActiveWorkbook, Excel.Workbook), "analysis choice rule", 2)
            ElseIf frmAnalysis.rbLogit.Checked Then
                WriteNumberToHiddenSheet(CType(applicationObject.ActiveWorkbook, Excel.Workbook), "analysis choice rule", 3)
            End If

            WriteNumberToHiddenSheet(CType(applicationObject.ActiveWorkbook, Excel.Workbook), "analysis num optimal", frmAnalysis.numerNumOptProds.Value)

            If frmAnalysis.chkIncrRev.Checked Then
                WriteNumberToHiddenSheet(CType(applicationObject.ActiveWorkbook, Excel.Workbook), "analysis incr rev", 1)
            Else
                WriteNumberToHiddenSheet(CType(applicationObject.ActiveWorkbook, Excel.Workbook), "analysis incr rev", 0)
            End If

            If frmAnalysis.chkFirsCol.Checked Then
                WriteNumberToHiddenSheet(CType(applicationObject.ActiveWorkbook, Excel.Workbook), "analysis first col", 1)
            Else
                WriteNumberToHiddenSheet(CType(applicationObject.ActiveWorkbook, Excel.Workbook), "analysis first col", 0)
            End If
            WriteDoubleToHiddenSheet(CType(applicationObject.ActiveWorkbook, Excel.Workbook), "BaseRevenue", sd.m_BaseRevenue)

            If frmAnalysis.chkLastCol.Checked Then
                WriteNumberToHiddenSheet(CType(applicationObject.ActiveWorkbook, Excel.Workbook), "analysis last col", 1)
            Else
                WriteNumberToHiddenSheet(CType(applicationObject.ActiveWorkbook, Excel.Workbook), "analysis last col", 0)
            End If

            If frmAnalysis.chkMarketShares.Checked Then
                WriteNumberToHiddenSheet(CType(applicationObject.ActiveWorkbook, Excel.Workbook), "analysis market shares", 1)
            Else
                WriteNumberToHiddenSheet(CType(applicationObject.ActiveWorkbook, Excel.Workbook), "analysis market shares", 0)
            End If

            If frmAnalysis.chkInclusion.Checked Then 'use constraint data
                WriteNumberToHiddenSheet(CType(applicationObject.ActiveWorkbook, Excel.Workbook), "inclusion", 1)
            Else
                WriteNumberToHiddenSheet(CType(applicationObject.ActiveWorkbook, Excel.Workbook), "inclusion", 0)
            End If

            WriteNumberToHiddenSheet(CType(applicationObject.ActiveWorkbook, Excel.Workbook), "optimize", frmAnalysis.tbOptimize.Value)

            If frmAnalysis.rbOptimizeRevenue.Checked Then
                WriteNumberToHiddenSheet(CType(applicationObject.ActiveWorkbook, Excel.Workbook), "optimizebyrevenue", 1)
            Else
                WriteNumberToHiddenSheet(CType(applicationObject.ActiveWorkbook, Excel.Workbook), "optimizebyrevenue", 0)
            End If

        End If

        ' Every range prompt follows this pattern. If an address was saved under the key, the
        ' InputBox (Type 8, which asks Excel for a cell range) opens pre-filled with "=" plus that
        ' address, and otherwise it opens empty. An exception from the prompt ends the routine
        ' without a message.
        Try
            'get the dStudyDesign
            x1 = ReadRangeFromHiddenSheet(CType(applicationObject.ActiveWorkbook, Excel.Workbook), "study design")
            InputBoxPrompt = "Please select the Cell Range for Study Design." & vbCr & _
                "The first column should contain Attribute Names, the next columns should contain Attribute Levels."
            If x1 Is Nothing Then
                dStudyDesign = applicationObject.InputBox(InputBoxPrompt, "Conjoint Analysis", , , , , , 8)
            Else
                dStudyDesign = applicationObject.InputBox(InputBoxPrompt, "Conjoint Analysis", "=" + x1, , , , , 8)
            End If
        Catch ex As Exception
            Exit Sub
        End Try

        ' The design must copy and pass validation before anything else is asked for, because sd's
        ' attribute and level counts set the size of every later table read.
        If Not CopyFromRangeToStudyDesign(sd, dStudyDesign, False) Then Exit Sub

        ' An invalid design shows the diagnostic text from getDiag and stops.
        If Not sd.IsValid Then
            MsgBox(sd.getDiag())
            Exit Sub
        End If

        ' Level inclusion is set only when optimal products are to be found. The other simulations
        ' leave sd's inclusion flags as they are.
        If frmAnalysis.rbOptimalProds.Checked Then
            If frmAnalysis.chkInclusion.Checked Then 'use constraint data
                'Read the constraints
                Dim numTimeOfLevelInValidRes As Integer
                Dim iInclusion As Integer
                Dim dIncl As Object
                Try
                    x1 = ReadRangeFromHiddenSheet(CType(applicationObject.ActiveWorkbook, Excel.Workbook), "level constraint")
                    InputBoxPrompt = "Please select the Cell Range for level constraints." & vbCr & _
                        "The first column should contain Attribute Names, the next columns should contain '1' or '0' to indicate level inclusion."
                    If x1 Is Nothing Then
                        dIncl = applicationObject.InputBox(InputBoxPrompt, "Conjoint Analysis", , , , , , 8)
                    Else
                        dIncl = applicationObject.InputBox(InputBoxPrompt, "Conjoint Analysis", "=" + x1, , , , , 8)
                    End If
                Catch ex As Exception
                    Trace.WriteLine("CU_RA0500: " & ex.Message)
                    Trace.Flush()
                    Exit Sub
                End Try

                'now read the table dIncl
                Try
                    ' The constraint table has a header row and attribute names in column 1. So
                    ' attribute index a and level index l sit at Cells(a + 2, l + 2) of the
                    ' selected range. For example, the second level of the third attribute (a = 2,
                    ' l = 1) comes from Cells(4, 3). A cell that cannot convert to Integer throws
                    ' and is reported below.
                    For i = 1 To sd.getNumAttributes ' i is index for attributes
                        For numTimeOfLevelInValidRes = 0 To sd.getNumLevels(i - 1) - 1
                            iInclusion = dIncl.Cells(i + 1, numTimeOfLevelInValidRes + 1 + 1).Value2()
                            sd.setLevelInclusion(i - 1, numTimeOfLevelInValidRes, iInclusion)
                        Next numTimeOfLevelInValidRes
                    Next i
                Catch ex As Exception
                    MsgBox("Error with Level Constraints: " + ex.Message + _
                        "  If using a template, make sure the correct numbers have been entered into the Level Constraints table.", _
                        MsgBoxStyle.Critical, "Conjoint Analysis")
                    Exit Sub
                End Try

            Else 'do not use constraint data
                Dim numTimeOfLevelInValidRes As Integer
                ' Without a constraint table, every level of every attribute is marked as included
                ' (1), so the optimization may use any level.
                For i = 1 To sd.getNumAttributes ' i is index for attributes
                    For numTimeOfLevelInValidRes = 0 To sd.getNumLevels(i - 1) - 1
                        sd.setLevelInclusion(i - 1, numTimeOfLevelInValidRes, 1)
                    Next numTimeOfLevelInValidRes
                Next i

            End If
        End If

        ' Revenue potentials are read only when incremental revenue is chosen. The same checkbox
        ' later switches the preference basis to REVENUE.
        If frmAnalysis.chkIncrRev.Checked Then 'read incr rev potentials is needed
            Dim numTimeOfLevelInValidRes As Integer
            Dim s As String
            Dim rev As Double
            Try
                x1 = ReadRangeFromHiddenSheet(CType(applicationObject.ActiveWorkbook, Excel.Workbook), "revenue potential")
                InputBoxPrompt = "Please select the Cell Range for Incremental Revenue Potentials." & vbCr & _
                    "The first row is the header row containing Level Names. For subsequent rows, the first column should contain Attribute Names, the next columns should contain Incremental Revenue Potentials."
                If x1 Is Nothing Then
                    dRevenues = applicationObject.InputBox(InputBoxPrompt, "Conjoint Analysis", , , , , , 8)
                Else
                    dRevenues = applicationObject.InputBox(InputBoxPrompt, "Conjoint Analysis", "=" + x1, , , , , 8)
                End If
            Catch ex As Exception
                Exit Sub
            End Try



            'now read the table dRevenues
            Try
                ' This table uses the same layout as the constraint table, so the values start at
                ' Cells(2, 2).
                For i = 1 To sd.getNumAttributes ' i is index for attributes
                    For numTimeOfLevelInValidRes = 0 To sd.getNumLevels(i - 1) - 1
                        s = dRevenues.Cells(i + 1, numTimeOfLevelInValidRes + 1 + 1).Value2()
                        ' The cell is first read as a string to catch blanks: an empty cell gives
                        ' Nothing, which Trim turns into "". Without this test, the Double read
                        ' below would turn a blank into 0 with no error. Text that is not numeric
                        ' fails that conversion and goes to the Catch.
                        If Trim(s) = "" Then
                            Throw New System.Exception("No data found in one of the cells.  An entry is required for each Attribute and each Level.")
                        End If

                        rev = dRevenues.Cells(i + 1, numTimeOfLevelInValidRes + 1 + 1).Value2()
                        sd.setRevenuePotentials(i - 1, numTimeOfLevelInValidRes, rev)
                    Next numTimeOfLevelInValidRes
                Next i
            Catch ex As Exception
                MsgBox("Error with Revenue Potentials: " + ex.Message + _
                    "  If using a template, make sure numbers have been entered into the Revenue Potentials table.", _
                    MsgBoxStyle.Critical, "Conjoint Analysis")
                Exit Sub
            End Try

        End If

        'read the partworths
        Try
            x1 = ReadRangeFromHiddenSheet(CType(applicationObject.ActiveWorkbook, Excel.Workbook), "partworths")
            InputBoxPrompt = "Please select the Cell Range for Preference Partworths."
            ' The prompt only describes the column layout. The same two flags go to
            ' ValidatePartworths and ReadPartworths, so the first column is treated as respondent
            ' IDs and the last as respondent weights.
            If frmAnalysis.chkFirsCol.Checked And frmAnalysis.chkLastCol.Checked Then
                InputBoxPrompt = InputBoxPrompt & vbCr & "The first column should contain Respondents’ Ids and the last column should contain Respondents’ Weights."
            ElseIf frmAnalysis.chkFirsCol.Checked Then
                InputBoxPrompt = InputBoxPrompt & vbCr & "The first column should contain Respondents’ Ids."
            ElseIf frmAnalysis.chkLastCol.Checked Then
                InputBoxPrompt = InputBoxPrompt & vbCr & "The last column should contain Respondents’ Weights."
            End If

            If x1 Is Nothing Then
                dPartworths = applicationObject.InputBox(InputBoxPrompt, "Conjoint Analysis", , , , , , 8)
            Else
                dPartworths = applicationObject.InputBox(InputBoxPrompt, "Conjoint Analysis", "=" + x1, , , , , 8)
            End If
        Catch ex As Exception
            Exit Sub
        End Try
        ' ReadPartworths is called only after ValidatePartworths has accepted the range with the
        ' same ID and weight flags.
        If Not ValidatePartworths(sd, dPartworths, frmAnalysis.chkFirsCol.Checked, frmAnalysis.chkLastCol.Checked) Then
            Exit Sub
        End If
        ' ReadPartworths is given adPartworths, adAlpha and asRespId, which start as Nothing.
        ' adPartworths and adAlpha are the arrays both RunMktShr calls use later.
        ReadPartworths(sd, dPartworths, adPartworths, frmAnalysis.chkFirsCol.Checked, frmAnalysis.chkLastCol.Checked, adAlpha, asRespId)
        Trace.WriteLine("   Demo?  " & bDemo)
        Trace.Flush()

        If bDemo Then
            Dim dummy
            dummy = applicationObject.ActiveWorkbook
        End If

        'get the dExistProd
        Try
            x1 = ReadRangeFromHiddenSheet(CType(applicationObject.ActiveWorkbook, Excel.Workbook), "existing profiles")
            InputBoxPrompt = "Please select the Cell Range for Existing Product Profiles."
            If x1 Is Nothing Then
                dExistProd = applicationObject.InputBox(InputBoxPrompt, "Conjoint Analysis", , , , , , 8)
            Else
                dExistProd = applicationObject.InputBox(InputBoxPrompt, "Conjoint Analysis", "=" + x1, , , , , 8)
            End If
        Catch ex As Exception
            Exit Sub
        End Try
        ' These arrays start as Nothing and are handed to the validators and RunMktShr. The ID
        ' arrays later label products in the output tables and charts.
        Dim aiExisProd(,) As Integer = Nothing
        Dim asExisProd(,) As String = Nothing
        Dim asProdIdArray() As String = Nothing
        Dim aiProfileChoicesSet(,) As Integer = Nothing
        Dim asTheoProd(,) As String = Nothing
        Dim asNewProdIdArray() As String = Nothing
        Dim adMktShares() As Single = Nothing

        'read existing profiles but don't check to see if it matches pairs
        If Not ValidateBundles(sd, dExistProd, aiExisProd, asExisProd, True, asProdIdArray) Then Exit Sub
        'get the dMarketShares
        If frmAnalysis.chkMarketShares.Checked Then
            Try
                x1 = ReadRangeFromHiddenSheet(CType(applicationObject.ActiveWorkbook, Excel.Workbook), "alpha range")
                ' The market-share range is stored under the key "alpha range". ValidateAlphaRange
                ' checks it and is given adMktShares, which RunMktShr and WriteMarketShares
                ' receive along with chkMarketShares.
                InputBoxPrompt = "Please select the Cell Range for Market Shares for the Existing Product Profiles."
                If x1 Is Nothing Then
                    dMarketShares = applicationObject.InputBox(InputBoxPrompt, "Conjoint Analysis", , , , , , 8)
                Else
                    dMarketShares = applicationObject.InputBox(InputBoxPrompt, "Conjoint Analysis", "=" + x1, , , , , 8)
                End If
            Catch ex As Exception
                Exit Sub
            End Try
            'make sure dimensions are correct
            If Not ValidateAlphaRange(dMarketShares, adMktShares) Then Exit Sub
        End If

        ' New profiles are asked for only in the with-new-products simulation. Otherwise dWithProd
        ' stays Nothing and aiProfileChoicesSet is not filled here.
        If frmAnalysis.rbWithNewProds.Checked Then

            'get the dWithProd
            Try
                x1 = ReadRangeFromHiddenSheet(CType(applicationObject.ActiveWorkbook, Excel.Workbook), "new profiles")
                InputBoxPrompt = "Please select the Cell Range for the New Product Profiles."
                If x1 Is Nothing Then
                    dWithProd = applicationObject.InputBox(InputBoxPrompt, "Conjoint Analysis", , , , , , 8)
                Else
                    dWithProd = applicationObject.InputBox(InputBoxPrompt, "Conjoint Analysis", "=" + x1, , , , , 8)
                End If
            Catch ex As Exception
                Exit Sub
            End Try

            ' New profiles are checked against the same design as the existing ones, and their IDs
            ' are gathered into asNewProdIdArray.
            If Not ValidateBundles(sd, dWithProd, aiProfileChoicesSet, asTheoProd, True, asNewProdIdArray) Then Exit Sub
        End If

        ' Range addresses are saved only here, after every selected range has passed its checks,
        ' so a run that stops on bad input keeps the earlier saved addresses. Optional ranges are
        ' saved only when their option is on, so other keys keep their old addresses.
        If frmAnalysis.chkSaveChoices.Checked Then 'save ranges in sheet
            WriteRangeToHiddenSheet(CType(applicationObject.ActiveWorkbook, Excel.Workbook), "study design", dStudyDesign)
            If frmAnalysis.chkIncrRev.Checked Then 'save ranges in sheet
                WriteRangeToHiddenSheet(CType(applicationObject.ActiveWorkbook, Excel.Workbook), "revenue potential", dRevenues)
            End If
            WriteRangeToHiddenSheet(CType(applicationObject.ActiveWorkbook, Excel.Workbook), "partworths", dPartworths)
            WriteRangeToHiddenSheet(CType(applicationObject.ActiveWorkbook, Excel.Workbook), "existing profiles", dExistProd)
            If frmAnalysis.chkMarketShares.Checked Then
                WriteRangeToHiddenSheet(CType(applicationObject.ActiveWorkbook, Excel.Workbook), "alpha range", dMarketShares)
            End If
            If frmAnalysis.rbWithNewProds.Checked Then
                WriteRangeToHiddenSheet(CType(applicationObject.ActiveWorkbook, Excel.Workbook), "new profiles", dWithProd)
            End If

            WriteNumberToHiddenSheet(CType(applicationObject.ActiveWorkbook, Excel.Workbook), "optimize", frmAnalysis.tbOptimize.Value)

            If frmAnalysis.rbOptimizeRevenue.Checked Then
                WriteNumberToHiddenSheet(CType(applicationObject.ActiveWorkbook, Excel.Workbook), "optimizebyrevenue", 1)
            Else
                WriteNumberToHiddenSheet(CType(applicationObject.ActiveWorkbook, Excel.Workbook), "optimizebyrevenue", 0)
            End If
        End If

        'get the decision rule
        If frmAnalysis.rbFirstChoice.Checked Then ' 4 diff decision rules, there's probably a better way to do this
            ' Each dialog choice maps to one MktShr.ITYP value, and y is passed to both RunMktShr
            ' calls and to WriteMarketShares.
            y = MktShr.ITYP.FIRSTCHOICE
        ElseIf frmAnalysis.rbShareOfPref.Checked Then
            y = MktShr.ITYP.SHAREOFPREF
        ElseIf frmAnalysis.rbLogit.Checked Then
            y = MktShr.ITYP.LOGIT
        ElseIf frmAnalysis.rbAlphaRule.Checked Then
            y = MktShr.ITYP.ALPHA
        End If

        'get the choices for preference base (mktshare or incr rev) MktShr.IPRF.REVENUE
        If frmAnalysis.chkIncrRev.Checked Then
            ' x3 is REVENUE when revenue potentials were read, and MKTSHR otherwise.
            x3 = MktShr.IPRF.REVENUE
        Else
            x3 = MktShr.IPRF.MKTSHR
        End If

        Dim aiRevenuePotentials(,) As Double = Nothing
        ' aiRevenuePotentials goes to the first pass, for existing products only, and
        ' adNewRevenuePotentials goes to the second. Both are then passed to WriteMarketShares.
        ' The first pass gives Nothing for the new-product arguments, which Visual Basic turns
        ' into False or 0 for value-type parameters.
        Dim adNewRevenuePotentials(,) As Double = Nothing

        'now, for this particular dset, do the market share calculation
        If Not RunMktShr(sd, y, x3, adPartworths, adAlpha, Nothing, Nothing, Nothing, frmAnalysis.rbOptimizeMarketShares.Checked, Nothing, _
                             aiExisProd, frmAnalysis.chkMarketShares.Checked, adMktShares, _
                             aiRevenuePotentials) Then
            Exit Sub
        End If

        ' This starts as whether new profiles were entered. It then decides whether optimal names
        ' are made, whether a second profile table is written and what count the charts receive.
        Dim bDoneWithNewProds As Boolean
        bDoneWithNewProds = frmAnalysis.rbWithNewProds.Checked

        ' The second pass repeats the call with the new-product settings: the with-new-products
        ' flag, whether optimal products are wanted and how many, and aiProfileChoicesSet.
        If Not RunMktShr(sd, y, x3, adPartworths, adAlpha, bDoneWithNewProds, _
                              frmAnalysis.rbOptimalProds.Checked, frmAnalysis.numerNumOptProds.Value, _
                              frmAnalysis.rbOptimizeMarketShares.Checked, aiProfileChoicesSet, _
                              aiExisProd, frmAnalysis.chkMarketShares.Checked, adMktShares, _
                              adNewRevenuePotentials) Then
            Exit Sub
        End If


        ' Names are made only when bDoneWithNewProds is True and optimal products were chosen, one
        ' per column of aiProfileChoicesSet. If UBound(aiProfileChoicesSet, 2) is 2, the names run
        ' from "Optimal Product 1" to "Optimal Product 3".
        If bDoneWithNewProds And frmAnalysis.rbOptimalProds.Checked Then
            ReDim asNewProdIdArray(UBound(aiProfileChoicesSet, 2))
            For i = 0 To UBound(asNewProdIdArray)
                asNewProdIdArray(i) = "Optimal Product " & (i + 1).ToString()
            Next i
        End If

        'create the workbook, create the three tables and fill them in

        wbNew = AddWorkbook(applicationObject, "Conjoint Analysis", "", HiddenSheetName)
        ' Each writer receives the range returned by the one before it, all on the first sheet of
        ' the new workbook. The study design range goes to WriteMarketShares, its result goes to
        ' the existing-profile table, and that table's range goes to the new-profile table.
        dStudyDesign = WriteStudyDesignTemplate(applicationObject, CType(wbNew.Sheets(1), Excel.Worksheet), sd, -1, 2, False, True)
        dMktShareOutput = WriteMarketShares(applicationObject, CType(wbNew.Sheets(1), Excel.Worksheet), dStudyDesign, sd, y, x3, _
                                 asProdIdArray, bDoneWithNewProds, _
                                 frmAnalysis.rbOptimalProds.Checked, asNewProdIdArray, _
                                 frmAnalysis.chkMarketShares.Checked, adMktShares, aiRevenuePotentials, adNewRevenuePotentials, frmAnalysis.rbOptimizeMarketShares.Checked)
        'should also write the market shares of the examined profiles
        dExistProd = WriteProductProfiles(applicationObject, True, False, wbNew.Sheets(1), dMktShareOutput, sd, ConvertProfilesToArrayList(aiExisProd, asProdIdArray), False)
        ' The second profile table is written only when bDoneWithNewProds is True, and the
        ' optimal-products flag is passed through to it.
        If bDoneWithNewProds Then
            WriteProductProfiles(applicationObject, False, frmAnalysis.rbOptimalProds.Checked, wbNew.Sheets(1), dExistProd, sd, ConvertProfilesToArrayList(aiProfileChoicesSet, asNewProdIdArray), False)
        End If

        'make some charts
        Dim numExis, numWith As Integer
        ' The chart counts are upper bounds, one less than the number of products. Three existing
        ' products give numExis = 2, and numWith = -1 means there are no new products.
        numExis = UBound(asProdIdArray)
        If bDoneWithNewProds Then
            numWith = UBound(asNewProdIdArray)
        Else
            numWith = -1
        End If

        ' A chart failure only shows a warning. The new workbook and its tables are already
        ' written by then and are kept.
        Try
            CreateMarketShareCharts(applicationObject, wbNew, dMktShareOutput, frmAnalysis.chkMarketShares.Checked, numExis, numWith, asNewProdIdArray)
        Catch ex As Exception
            MsgBox("Error generating charts: " + ex.Message, MsgBoxStyle.Exclamation, "Conjoint Analysis")
        End Try

        End Using
    End Sub
End Class
