' Turns a selected block of choice data on a worksheet into row arrays for the MNL model, and
' builds a formatted results worksheet from a model summary file. Two counting helpers read one
' column to measure how a data block repeats. AddRangeToArrayList needs _iCases, _iAlternatives
' and the _sAlternatives and _sVariables arrays set up before it runs. It copies each row, fills
' those name arrays and _arRespondentID, and inserts "Dummy (No Choice)" rows built by
' AddDummyOption. CreateAnalysisWks pastes the summary text into a new workbook, formats each
' block marked by a <RhealData> row through FormatMNLAnalysis, and then deletes the marker rows.
#Region "Imports"

Imports PG = PLUSManaged
Imports MEXLlib
Imports MEXLgui
Imports MEXL.ConjointLib
Imports SeedGen = System.DateTime
Imports System.Math

Imports ToolsFit = PLUSManaged.CurveFit.Tools
Imports System.IO
Imports System.Windows.Forms

#End Region

Partial Public Class MNLAnalysis
#Region "Constant Variables"
#End Region

#Region "Member Variables"

#End Region

#Region "Analysis Worksheet Methods"
    ''' <summary>
    ''' Counts distinct case labels in one column, starting below the header row, until the first
    ''' label comes back. Blank cells are skipped. For example, "1", "", "2", "", "1" returns 2, and
    ''' a column where the first label never reappears returns the count of non-blank labels.
    ''' </summary>
    Private Function GetNoOfCasesInRanges(ByVal rng As Microsoft.Office.Interop.Excel.Range, ByVal ColumnNum As Integer) As Integer
        Dim iCasesCount As Integer
        Dim sTemp As String
        Dim sCompare As String = String.Empty
        Dim r As Integer

        For r = 2 To rng.Rows.Count
            sTemp = rng.Cells(r, ColumnNum).Text
            If sCompare = String.Empty Then
                sCompare = sTemp
                iCasesCount += 1
            Else
                ' A non-blank cell equal to the first label means the block of cases has started
                ' over, so the count so far is the answer.
                If sTemp.Length > 0 And sCompare = sTemp Then
                    Return iCasesCount
                Else
                    If sTemp.Length > 0 And sCompare <> sTemp Then
                        iCasesCount += 1
                    End If
                End If
            End If
        Next
        Return iCasesCount
    End Function
    ''' <summary>
    ''' Gets the number of elements the Alternatives header repeats for in the data selected. 
    ''' When the first value of the column appears again, method returns with current count. 
    ''' When complete range is done reading alternatives, it returns with the current alternative count 
    ''' </summary>
    ''' <param name="rng">Excel range being examined</param>
    ''' <param name="ColumnNum">Column number to get the values for</param>
    ''' <returns>Number of rows read before the first alternative repeats, otherwise the number of rows read</returns>
    Private Function GetNoOfAlternativesInRanges(ByVal rng As Microsoft.Office.Interop.Excel.Range, ByVal ColumnNum As Integer) As Integer
        Dim iAlternativesCount As Integer
        Dim sTemp As String
        Dim sCompare As String = String.Empty
        Dim r As Integer

        For r = 2 To rng.Rows.Count
            sTemp = rng.Cells(r, ColumnNum).Text
            If sCompare = String.Empty Then
                sCompare = sTemp
            Else
                ' Trace: A, B, C, A returns 3 at the second A, because the first row is counted
                ' before any comparison is made.
                If sCompare = sTemp Then
                    Return iAlternativesCount
                End If
            End If
            iAlternativesCount += 1
        Next
        Return iAlternativesCount
    End Function
    ''' <summary>
    ''' Builds one string array per data row. The columns are laid out as optional respondent,
    ''' optional case, optional alternative, then the choice column, then the variable columns.
    ''' Where an observation has no chosen alternative, it adds a "Dummy (No Choice)" row that is
    ''' selected there. Once that happens, an unselected dummy row is also added to every other
    ''' observation, so all observations keep the same number of rows. j tracks how many arrays are
    ''' in arRanges so those later inserts land at observation boundaries.
    ''' </summary>
    Private Function AddRangeToArrayList(ByVal rng As Microsoft.Office.Interop.Excel.Range) As ArrayList
        Dim arRanges As New ArrayList
        Dim sArray() As String
        Dim r, c, i, j, k As Integer
        Dim iPos As Integer
        Dim iChoice As Integer
        Dim l As Integer

        Dim sCopy As String = String.Empty
        Dim sAlternative As String = String.Empty
        Dim sRespondent As String
        Dim sCase As String
        Dim sCaseKeep As String = String.Empty
        Dim sAlternativeCheck As String = String.Empty
        Dim iChoicecheck As Integer = 0
        Dim bAddSelected As Boolean = False
        Dim bCopy As Boolean = False
        Dim iAddCtr As Integer = 0
        Dim iCtr As Integer = 1
        Dim bChoices As New ArrayList
        Dim iChoiceCtr As Integer

        Dim sRespdntIDPrev As String = Nothing

        Dim bChoice As Boolean
        Dim iBounds As Integer
        Dim sFulldata() As String
        Dim oException As Exception

        iChoiceCtr = 3
        For r = 2 To rng.Rows.Count
            ReDim sArray(rng.Columns.Count - 1)
            i = 1
            If _bRespondentsAvailable Then
                sRespondent = rng.Cells(r, i).Text
                ' A respondent ID is recorded once per block of _iCases * _iAlternatives rows,
                ' because Mod binds looser than *. With 3 cases and 2 alternatives, IDs are taken
                ' at data rows 0, 6, 12 and so on. Blank IDs become numbered "MissingID" entries.
                If iAddCtr Mod _iCases * _iAlternatives = 0 Then
                    If sRespondent = String.Empty Then
                        _arRespondentID.Add("MissingID " & iCtr.ToString)
                        iCtr += 1
                    Else
                        _arRespondentID.Add(sRespondent)
                    End If

                End If
                iAddCtr += 1
                ' A blank respondent or case cell inherits the last value seen. When the case
                ' label changes, sCopy keeps the previous label so a dummy row can be tagged with
                ' the observation that just ended.
                If sRespondent = String.Empty Then
                    sArray(i - 1) = sRespdntIDPrev
                Else
                    If sRespdntIDPrev <> sRespondent Then
                        sArray(i - 1) = sRespondent
                        sRespdntIDPrev = sRespondent
                    End If
                End If

                i += 1
            End If

            If _bCasesAvailable Then
                sCase = rng.Cells(r, i).Text
                If sCase = String.Empty Then
                    sArray(i - 1) = sCaseKeep
                Else
                    If sCaseKeep <> sCase Then
                        sArray(i - 1) = sCase
                        sCopy = sCaseKeep
                        sCaseKeep = sCase
                    End If
                End If
                i += 1
            End If

            If _bAlternativesAvailable Then
                sAlternative = rng.Cells(r, i).Text
                sArray(i - 1) = sAlternative
                i += 1
                ' Only the first rows, up to the preallocated size of _sAlternatives, supply the
                ' alternative names.
                If k <= _sAlternatives.GetUpperBound(0) Then
                    _sAlternatives(k) = sAlternative
                    k += 1
                End If
            End If

            DataIntegrity.ValidateRange(xlApp, wbOrig, wbOrig.Worksheets(rng.Worksheet.Name), rng.Cells(r, i), True)
            ' Any choice outside 0 to 1 stops the analysis. The user is shown a message first, so
            ' the thrown exception carries only a placeholder text.
            If DataIntegrity.IsNumberOutOfRange(xlApp, wbOrig, wbOrig.Worksheets(rng.Worksheet.Name), rng.Cells(r, i), 0, 1, True) Then
                MessageBox.Show("Choices can only take the value 0 or 1, or be left blank (equivalent to 0). Data analysis cannot proceed." & Chr(13) & Chr(10) & " Please modify data accordingly and run analysis again.", "Invalid Data", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Throw New Exception("No Message")
            End If
            ' An empty choice cell counts as 0.
            iChoice = IIf(IsNothing(rng.Cells(r, i).Value), 0, rng.Cells(r, i).Value)
            sArray(i - 1) = iChoice
            i += 1

            If _iAlternatives > 1 Then
                ' The first alternative seen marks where each observation starts. When that
                ' alternative appears again, the previous observation is complete and its choice
                ' state in iChoicecheck can be settled.
                If sAlternativeCheck = String.Empty Then
                    sAlternativeCheck = sAlternative
                    bAddSelected = False
                    If iChoice = Choice And bAddSelected = False Then
                        iChoicecheck = iChoice
                        bAddSelected = True
                    End If
                ElseIf sAlternativeCheck = sAlternative Then
                    bAddSelected = False
                    ' The previous observation had nothing chosen, so a selected dummy is appended
                    ' for it. On the first such event, the loop walks back one observation at a
                    ' time and inserts an unselected dummy after each earlier one. With 3
                    ' alternatives and j = 10 after the append, it inserts at index 6 and then at
                    ' index 3. Going from high to low keeps the lower indices valid.
                    If iChoicecheck = 0 Then
                        arRanges.Add(AddDummyOption(1, _iVariables, rng.Columns.Count - 1, sCopy))
                        j += 1
                        If bCopy = False Then
                            For iPos = j - (_iAlternatives + 1) To _iAlternatives Step -_iAlternatives

                                ' The dummy takes its case value from the row just before the
                                ' insertion point: the second column when respondents are present,
                                ' otherwise the first.
                                sFulldata = arRanges.Item(iPos - 1)

                                If _bRespondentsAvailable Then
                                    arRanges.Insert(iPos, AddDummyOption(0, _iVariables, rng.Columns.Count - 1, sFulldata.GetValue(1)))
                                    Try
                                    Catch ex As Exception
                                        Dim ex2 As New Exception(ex.Message & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "  Make sure the respondent above the selected one chose one of the alternatives.", ex.InnerException)
                                        rng.Cells(r, 1).Select()
                                        Throw ex2
                                    End Try
                                Else
                                    arRanges.Insert(iPos, AddDummyOption(0, _iVariables, rng.Columns.Count - 1, sFulldata.GetValue(0)))
                                End If
                                j += 1
                            Next
                            bCopy = True
                        End If
                    Else
                        ' The previous observation had a choice, and dummies are already in use,
                        ' so it gets an unselected dummy to keep its row count equal to the
                        ' others.
                        If bCopy Then
                            arRanges.Add(AddDummyOption(0, _iVariables, rng.Columns.Count - 1, sCopy))
                        End If
                    End If
                    iChoicecheck = iChoice
                    If iChoice = Choice And bAddSelected = False Then
                        bAddSelected = True
                    End If

                Else
                    If iChoice = Choice And bAddSelected = False Then
                        iChoicecheck = iChoice
                        bAddSelected = True
                    ElseIf iChoice = Choice And bAddSelected = True Then
                        Throw New Exception("ME4XL Error:  More than one alternative selected for one observation.  Choose only one alternative per observation.")
                    End If

                End If
            ElseIf _iAlternatives = 1 Then
                ' With a single alternative, every choice is kept for the all-equal check at the
                ' end. The first 0 found inserts an unselected dummy after each earlier row,
                ' stepping back one row at a time.
                bChoices.Add(iChoice)
                If iChoice = 0 Then
                    If bCopy = False Then
                        For iPos = j To _iAlternatives Step -_iAlternatives

                            sFulldata = arRanges.Item(iPos - 1)

                            If _bRespondentsAvailable Then
                                arRanges.Insert(iPos, AddDummyOption(0, _iVariables, rng.Columns.Count - 1, sFulldata.GetValue(1)))
                            Else
                                arRanges.Insert(iPos, AddDummyOption(0, _iVariables, rng.Columns.Count - 1, sFulldata.GetValue(0)))
                            End If

                            j += 1
                        Next
                        bCopy = True
                    End If
                End If
            End If
            ' The variable columns are copied as they are. Their header names fill _sVariables
            ' from row 1, once.
            For c = i To rng.Columns.Count

                DataIntegrity.ValidateRange(xlApp, wbOrig, wbOrig.Worksheets(rng.Worksheet.Name), rng.Cells(r, c), False)
                sArray(c - 1) = rng.Cells(r, c).Value
                If l <= _sVariables.GetUpperBound(0) Then
                    _sVariables(l) = rng.Cells(1, c).Text
                    l += 1
                End If
            Next


            arRanges.Add(sArray)
            j += 1
            If _bAlternativesAvailable = False And bCopy Then
                ' Without an alternative column, once dummies are in use each row gets a paired
                ' dummy with the opposite choice, so each pair has exactly one selected row.
                arRanges.Add(AddDummyOption(IIf(iChoice = 0, 1, 0), _iVariables, rng.Columns.Count - 1, sCaseKeep))
            End If
        Next
        ' The loop never reaches the start of another observation after the last one, so its
        ' missing choice is settled here. With 3 alternatives and j = 12, dummies go in at indices
        ' 9, 6 and 3.
        If _bAlternativesAvailable And _iAlternatives > 1 And bCopy = False And iChoicecheck = 0 Then
            For iPos = j - _iAlternatives To _iAlternatives Step -_iAlternatives
                sFulldata = arRanges.Item(iPos - 1)
                If _bRespondentsAvailable Then
                    arRanges.Insert(iPos, AddDummyOption(0, _iVariables, rng.Columns.Count - 1, sFulldata.GetValue(1)))
                Else
                    arRanges.Insert(iPos, AddDummyOption(0, _iVariables, rng.Columns.Count - 1, sFulldata.GetValue(0)))
                End If
            Next
            bCopy = True
        End If
        ' The last observation's own dummy is selected unless that observation already had a
        ' choice.
        If _bAlternativesAvailable And bCopy Then
            arRanges.Add(AddDummyOption(IIf(iChoicecheck = 1, 0, 1), _iVariables, rng.Columns.Count - 1, sCaseKeep))
        End If
        ' The dummy becomes an extra named alternative at the end of _sAlternatives, and
        ' _iAlternatives grows by one to match the rows now present per observation.
        If bCopy Then
            ReDim Preserve _sAlternatives(_sAlternatives.GetLength(0))
            If _sAlternatives(0) Is Nothing OrElse _sAlternatives(0).Trim = "" Then
                _sAlternatives(0) = "Response"
            End If
            _sAlternatives(_sAlternatives.GetUpperBound(0)) = "Dummy (No Choice)"
            _iAlternatives += 1
        End If
        ' This check runs only when no dummy was added, since adding one raises _iAlternatives to
        ' at least 2. It throws if every recorded choice is equal, and also if zero or one choice
        ' was recorded.
        If _iAlternatives = 1 Then
            bChoice = True
            For iBounds = 0 To bChoices.Count - 2 Step 1
                If bChoices(iBounds) <> bChoices(iBounds + 1) Then
                    bChoice = False
                    Exit For
                End If
            Next
            If bChoice Then
                oException = New Exception("All choices are same")
                Throw oException
            End If
        End If

        Return arRanges
    End Function

    ''' <summary>
    ''' Builds a dummy row of Length + 1 cells, the same width as a data row. The respondent cell is
    ''' blank, the case cell holds CaseVal, the alternative is labelled "Dummy (No Choice)", the
    ''' choice cell holds ChoiceValue, and every variable is 0.
    ''' </summary>
    Private Function AddDummyOption(ByVal ChoiceValue As Integer, ByVal VariableCount As Integer, ByVal Length As Integer, ByVal CaseVal As String) As String()
        Dim iCtr As Integer
        Dim sArray() As String
        ReDim sArray(Length)
        Dim i As Integer
        If _bRespondentsAvailable Then
            sArray(i) = ""
            i += 1
        End If
        If _bCasesAvailable Then
            sArray(i) = CaseVal
            i += 1
        End If
        If _bAlternativesAvailable Then
            sArray(i) = "Dummy (No Choice)"
            i += 1
        End If
        sArray(i) = ChoiceValue
        i += 1
        For iCtr = i To Length
            sArray(iCtr) = 0
        Next
        Return sArray
    End Function


    ''' <summary>
    ''' Loads the model summary text onto the clipboard, pastes it into a new single-sheet workbook,
    ''' and formats each marked table.
    ''' </summary>
    Private Sub CreateAnalysisWks(ByVal summaryFile As String)

        Dim sr As StreamReader = Nothing   ' reads the MNL model summary file
        Dim s As String = ""               ' string for contents of MNL model summary file
        Dim iCtr As Integer

        Dim r1 As Microsoft.Office.Interop.Excel.Range
        Dim rng As Microsoft.Office.Interop.Excel.Range
        Dim rngStart As Microsoft.Office.Interop.Excel.Range
        Dim iRowsDeletes() As Integer
        Dim oException As Exception

        Try
            sr = New StreamReader(summaryFile)
            ' Read the file and put its contents on the clipboard.
            s = sr.ReadToEnd
            ' The summary goes onto the clipboard so it can be pasted into the worksheet below and
            ' split into cells there.
            System.Windows.Forms.Clipboard.SetDataObject(s, False)
        Catch
            Trace.WriteLine("    Failed to read entire MNL file")
            Trace.Flush()
        Finally
            sr.Close()
        End Try

        Trace.WriteLine("    About to add workbook " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        Try
            _wbAnalysis = xlApp.Workbooks.Add
        Catch oException
            Trace.WriteLine("    Failed adding workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.WriteLine(oException.ToString)
            Trace.Flush()
        End Try
        Trace.WriteLine("    Added workbook " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        ' Sheets are deleted from the highest index down so the remaining indices do not shift,
        ' leaving only the first sheet.
        For iCtr = _wbAnalysis.Worksheets.Count To 2 Step -1
            _wbAnalysis.Worksheets(iCtr).Delete()
        Next
        _wksAnalysis = _wbAnalysis.Sheets(1)     ' Uses the first worksheet for the Analysis
        Trace.WriteLine("    Found worksheet for Analaysis " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        _wksAnalysis.Name = "Customer Choice Analysis"
        Trace.WriteLine("    Modified worksheet for Analaysis " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        ' Gives column B some content, so that Text to Columns has data to parse.
        If _wksAnalysis.Range("B2").Value = "" Then
            _wksAnalysis.Range("B2").Value = vbTab
        End If

        '** Split column B into tab-delimited columns
        _wksAnalysis.Columns("B:B").Select()
        ' Running Text to Columns with tab as the only delimiter sets how Excel splits plain text
        ' pasted afterwards, so the pasted summary lands one value per cell.
        xlApp.Selection.TextToColumns(Destination:=_wksAnalysis.Range("B2"), _
            ConsecutiveDelimiter:=False, TAB:=True, Semicolon:=False, Comma:=False, Space:=False, _
            Other:=False, _
            DataType:=Microsoft.Office.Interop.Excel.XlTextParsingType.xlDelimited, _
            TextQualifier:=Microsoft.Office.Interop.Excel.XlTextQualifier.xlTextQualifierDoubleQuote)
        _wksAnalysis.Columns("A:A").ColumnWidth = 2
        ' Paste the summary from the clipboard
        r1 = _wksAnalysis.Range("B2")
        r1.PasteSpecial(Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll, Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone)
        ' Each "<RhealData>" marker row holds four counts to its right: column headers, row
        ' headers, tables and description lines. The block to format starts on the row below the
        ' marker.
        rng = _wksAnalysis.Cells.Find(what:="<RhealData>")
        rngStart = rng
        ' FindNext wraps around the sheet, so the loop ends when it returns to the first marker
        ' found.
        Do
            FormatMNLAnalysis(rng.Offset(1, 0), rng.Offset(0, 1).Value, rng.Offset(0, 2).Value, rng.Offset(0, 3).Value, rng.Offset(0, 4).Value)
            If IsNothing(iRowsDeletes) Then
                ReDim iRowsDeletes(0)
            Else
                ReDim Preserve iRowsDeletes(iRowsDeletes.Length)
            End If
            iRowsDeletes(iRowsDeletes.GetUpperBound(0)) = rng.Row
            rng = _wksAnalysis.Cells.FindNext(after:=rng)
        Loop While rngStart.AddressLocal <> rng.AddressLocal

        ' Each deletion moves the rows below it up by one, so the nth recorded row is reduced by
        ' n. For example, markers at rows 5, 20 and 40 are deleted as 5, 19 and 38.
        For iCtr = 0 To iRowsDeletes.GetUpperBound(0)
            _wksAnalysis.Rows(iRowsDeletes(iCtr) - iCtr).Delete()
        Next
        _wksAnalysis.Range("B2").Select()
    End Sub
    ''' <summary>
    ''' Formats one block that starts at formatRng. The block has a title cell, DescriptionCount
    ''' description lines and then TableCount tables, each laid out by FormatTable.
    ''' </summary>
    Private Sub FormatMNLAnalysis(ByVal formatRng As Microsoft.Office.Interop.Excel.Range, ByVal ColHeaderCount As Integer, ByVal RowHeaderCount As Integer, ByVal TableCount As Integer, ByVal DescriptionCount As Integer)
        Dim rngHead As Microsoft.Office.Interop.Excel.Range
        Dim rngDescription As Microsoft.Office.Interop.Excel.Range
        Dim iCtr As Integer
        Dim iRowCounter As Integer
        Dim sHead As String

        ' Set the widths of the table's columns
        formatRng.Offset(0, 0).ColumnWidth = 15
        For iCtr = 1 To ColHeaderCount
            formatRng.Offset(0, iCtr).ColumnWidth = 10
        Next

        rngHead = formatRng.Offset(0, 0)
        rngHead.Font.Size = 14
        rngHead.Font.Bold = True
        rngHead.Font.Italic = True
        rngHead.Font.ColorIndex = 41
        rngHead.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignGeneral
        rngHead.VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        sHead = rngHead.Text
        rngHead = Nothing

        For iCtr = 1 To DescriptionCount
            rngDescription = formatRng.Offset(iCtr, 0)
            rngDescription.Font.Size = 10
            rngDescription.Font.Bold = True
            rngDescription.Font.Italic = False
            rngDescription.Font.ColorIndex = 48
            rngDescription.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignGeneral
            rngDescription.VerticalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            rngDescription = Nothing
        Next
        ' After the loop, iCtr equals DescriptionCount + 1, which is the first row below the
        ' descriptions; it is 1 when there are none.
        iRowCounter = iCtr
        For iCtr = 1 To TableCount
            ' Each table takes RowHeaderCount + 2 rows. With 2 descriptions and 3 row headers, the
            ' tables start at offsets 3, 8, 13 and so on.
            Call FormatTable(sHead, formatRng.Offset(iRowCounter, 0), RowHeaderCount, ColHeaderCount, iCtr)
            iRowCounter += RowHeaderCount + 2
        Next
    End Sub
#End Region

End Class
