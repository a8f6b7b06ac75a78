' Runs a GE matrix analysis for the active Excel workbook. It shows an options dialog and then
' asks, through Excel's range InputBox, for five ranges: horizontal ratings, horizontal weights,
' vertical ratings, vertical weights and market sizes. Each data cell is bounds-checked, and the
' user may stop on any out-of-range value. A hidden worksheet left by an earlier run supplies the
' default addresses and, when saving is chosen on a writable workbook, receives the new ones. Once
' all five ranges are chosen, StartCreation runs, the values are pasted into the ranges that
' cellRng names in wb, and StartComputing finishes the work.
Imports System.Windows.Forms
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class GEAnalysis

    ''' <summary>
    ''' Collects and validates the five input ranges in a fixed order, then hands off to
    ''' StartCreation and StartComputing; bDemo is only passed through to StartComputing. Any early
    ''' Exit Sub still runs the Finally block, so screen updating is always switched back on.
    ''' </summary>
    Public Sub RunAnalysis(ByVal applicationObject As Object, ByVal bDemo As Boolean)
        ' Stays Nothing when the lookup below throws, and that is the only signal used to tell a
        ' first run from a rerun.
        Dim wrksheetHidden As Object
        Dim rngInput As Object
        Dim rngFind As Object
        Dim rngHorRatings As Object
        Dim rngHorWeights As Object
        Dim rngVerRatings As Object
        Dim rngVerWeights As Object
        Dim rngMarketSizes As Object
        Dim AfromA As Excel.Range
        Dim AtoB As Excel.Range
        ' Decides for all five prompts at once whether the user gets an empty InputBox or one
        ' prefilled with the address saved by an earlier run.
        Dim bFirstRun As Boolean = False
        Dim bIsReadOnly As Boolean
        Dim frmAnalysis As frmGEAnalysis
        Dim sDefaultRange As String
        Dim sInstallPath As String
        Dim sMessage As String
        Dim nMaxField As Integer
        Dim drc As DialogResult
        Dim i As Integer
        Dim j As Integer
        Try

            System.Diagnostics.Trace.WriteLine("    RunAnalysis:  Entered " & Now.ToString("H:mm:ss:ffff"))
            System.Diagnostics.Trace.Flush()

            ' The late-bound application and the active workbook go into class-level fields that
            ' the rest of this method and the later creation and computing steps use.
            xlApp = applicationObject
            wbOrig = xlApp.ActiveWorkbook

            ' An unusable workbook ends the method before any form or prompt is shown.
            If Utils.ValidWB(wbOrig) = False Then
                Exit Sub
            End If

            frmAnalysis = New frmGEAnalysis
            ' A read-only workbook cannot hold the hidden sheet, so the form's save option is
            ' disabled, and the same flag is checked again before anything is written.
            bIsReadOnly = wbOrig.ReadOnly
            frmAnalysis.DisableSavingChoice = bIsReadOnly

            ' Passed as the HelpFile argument of InputBox on reruns, so the prompts can link to
            ' the installed help file.
            sInstallPath = InstallInfo.GetPath(False) & "MExl.chm"

            System.Diagnostics.Trace.WriteLine("    Show Run GE Analysis Form " & Now.ToString("H:mm:ss:ffff"))
            System.Diagnostics.Trace.Flush()

            ' Closing or cancelling the options form ends the run with nothing changed.
            If frmAnalysis.ShowDialog() <> Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If
            System.Diagnostics.Trace.WriteLine("    User clicked ""OK"". Start Analysis " & Now.ToString("H:mm:ss:ffff"))
            System.Diagnostics.Trace.Flush()

            ' Check to see if there is a hidden worksheet that contains a previous setup range
            Try
                System.Diagnostics.Trace.WriteLine("    find hidden worksheet in original workbook " & Now.ToString("H:mm:ss:ffff"))
                System.Diagnostics.Trace.Flush()
                ' Worksheets(name) throws when no sheet has that name; the catch swallows this and
                ' leaves wrksheetHidden as Nothing, which marks a first run.
                wrksheetHidden = wbOrig.Worksheets(HiddenSheetName)
                System.Diagnostics.Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
                System.Diagnostics.Trace.Flush()
            Catch ex As Exception
                System.Diagnostics.Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
                System.Diagnostics.Trace.Flush()

            End Try


            ' A sheet found under HiddenSheetName means its saved addresses can prefill the
            ' prompts below.
            If IsNothing(wrksheetHidden) Then
                bFirstRun = True
            Else
                bFirstRun = False
            End If
            '-- 1st question --
            System.Diagnostics.Trace.WriteLine("    Selecting Horizontal Ratings Range " & Now.ToString("H:mm:ss:ffff"))
            System.Diagnostics.Trace.Flush()
            sMessage = "Please select Cell Range for Horizontal Axis Ratings." & vbNewLine & vbNewLine & _
                    "The first column should contain Horizontal Factor Labels.  The first row should contain Item Labels (e.g., business units, products)."
            If bFirstRun = True Then
                ' Type 8 makes Excel return a Range when the user selects cells and the Boolean
                ' False when the user cancels, which is why the result is tested both ways below.
                rngInput = xlApp.InputBox(Prompt:=sMessage, Title:="GE Matrix", Type:=8)
            Else
                ' Finds the label cell on the hidden sheet and reads the saved address from the
                ' cell just to its right. If the label is missing, Find returns Nothing, Offset
                ' fails, and the outer Catch shows the error.
                rngFind = wrksheetHidden.Cells.Find(HorizontalRatings).Offset(0, 1)
                sDefaultRange = rngFind.Value

                ' Set only here but reused by the three later prompts, which is sound because
                ' bFirstRun cannot change between prompts; it fills the HelpContextID position of
                ' InputBox.
                nMaxField = 5000
                ' Positional form of InputBox: prompt, no title, the saved address as the default
                ' text, help file, help context and range type.
                rngInput = xlApp.InputBox(sMessage, , sDefaultRange, , , sInstallPath, nMaxField, 8)
            End If

            ' Separates a real selection from the False that InputBox returns on Cancel.
            If TypeOf rngInput Is Excel.Range Then
                If IsNothing(rngInput) = False Then
                    ' Needs a label column plus at least two item columns, so the width must be
                    ' three or more; a two-column selection such as A1:B5 is rejected.
                    If CType(rngInput, Excel.Range).Columns.Count <= 2 Then
                        MsgBox("Please select at least two columns of data along with row and column headings.", MsgBoxStyle.Exclamation, "Aborting...")
                        Exit Sub
                    End If
                    'save this range
                    SelcellRng.sHorizontalRatings = "''" & rngInput.Worksheet.Name & "'!" & rngInput.Address.ToString
                    ' The first column holds factor labels and the first row item labels, so both
                    ' counts drop the header: B2:E6 gives 4 columns and 5 rows, hence 3 items and
                    ' 4 horizontal factors.
                    iItems = CType(rngInput, Excel.Range).Columns.Count - 1
                    iHorFactors = rngInput.Rows.Count - 1
                    rngHorRatings = rngInput
                    System.Diagnostics.Trace.WriteLine("    Selected Horizontal Ratings Range " & Now.ToString("H:mm:ss:ffff"))
                    System.Diagnostics.Trace.Flush()

                    ' Both loops start at 2 to skip the header row and the label column; Item(j,
                    ' i) addresses row j and column i relative to the selection, not the sheet.
                    For i = 2 To rngHorRatings.Columns.Count
                        For j = 2 To rngHorRatings.Rows.Count
                            ' Each data cell goes through DataIntegrity.ValidateRange before the
                            ' bounds test on the same cell.
                            DataIntegrity.ValidateRange(CType(xlApp, Excel.Application), CType(wbOrig, Excel.Workbook), wbOrig.Worksheets(rngInput.Worksheet.Name), rngHorRatings.Item(j, i), False)
                            ' Tests the cell against 1 to 5. The question is asked once for every
                            ' offending cell, so a range with three bad values can prompt three
                            ' times; answering Yes moves on to the next cell.
                            If DataIntegrity.IsNumberOutOfRange(CType(xlApp, Excel.Application) _
                                , CType(wbOrig, Excel.Workbook) _
                                , wbOrig.Worksheets(rngInput.Worksheet.Name) _
                                , rngHorRatings.Item(j, i) _
                                , 1.0#, 5.0#, False) = True Then
                                drc = MessageBox.Show("All Horizontal Ratings should range between 1 and 5. Running the analysis using Ratings outside these ranges might create an unreadable map." & vbNewLine & "Would you like to continue?", "Invalid Data", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                                If drc = DialogResult.No Then
                                    ' The text "No Message" is a sentinel: the Catch below
                                    ' recognises it and ends the run without showing a second
                                    ' message box.
                                    Throw New Exception("No Message")
                                End If
                            End If
                        Next
                    Next

                Else
                    Exit Sub
                End If
            ElseIf rngInput = False Then
                ' Cancel on the InputBox ends the run; an earlier cancel leaves the later ranges
                ' unasked.
                Exit Sub
            End If
            '-- 2nd question --
            System.Diagnostics.Trace.WriteLine("    Selecting Horizontal Weights Range " & Now.ToString("H:mm:ss:ffff"))
            System.Diagnostics.Trace.Flush()
            sMessage = "Please select Cell Range for Horizontal Axis Weights." & vbNewLine & vbNewLine & _
                    "The first row should contain Weight Labels."
            If bFirstRun = True Then
                rngInput = xlApp.InputBox(Prompt:=sMessage, Title:="GE Matrix", Type:=8)
            Else
                ' Same lookup as for the ratings, using the horizontal weights label on the hidden
                ' sheet.
                rngFind = wrksheetHidden.Cells.Find(HorizontalWeights).Offset(0, 1)
                sDefaultRange = rngFind.Value

                rngInput = xlApp.InputBox(sMessage, , sDefaultRange, , , sInstallPath, nMaxField, 8)
            End If
            If TypeOf rngInput Is Excel.Range Then
                If IsNothing(rngInput) = False Then
                    If CType(rngInput, Excel.Range).Columns.Count < 1 Then
                        MsgBox("Please select at least two columns of data along with column headings.", MsgBoxStyle.Exclamation, "Aborting...")
                        Exit Sub
                    End If
                    'save this range
                    SelcellRng.sHorizontalWeights = "''" & rngInput.Worksheet.Name & "'!" & rngInput.Address.ToString
                    ' Weights have labels only in the first row, so every column counts as a
                    ' weight column.
                    iWeights = rngInput.Columns.Count

                    rngHorWeights = rngInput
                    System.Diagnostics.Trace.WriteLine("    Selected Horizontal Ratings Range " & Now.ToString("H:mm:ss:ffff"))
                    System.Diagnostics.Trace.Flush()
                    ' Starts at column 1 because weight ranges have no label column; only row 1 is
                    ' skipped as headers.
                    For i = 1 To rngHorWeights.Columns.Count
                        For j = 2 To rngHorWeights.Rows.Count
                            DataIntegrity.ValidateRange(CType(xlApp, Excel.Application), CType(wbOrig, Excel.Workbook), wbOrig.Worksheets(rngInput.Worksheet.Name), rngHorWeights.Item(j, i), False)
                            If DataIntegrity.IsNumberOutOfRange(CType(xlApp, Excel.Application) _
                                , CType(wbOrig, Excel.Workbook) _
                                , wbOrig.Worksheets(rngInput.Worksheet.Name) _
                                , rngHorWeights.Item(j, i) _
                                , 1.0#, 5.0#, False) = True Then
                                ' Weights use the same 1 to 5 bounds as the ratings and the same
                                ' Yes/No choice per bad cell.
                                drc = MessageBox.Show("All Horizontal Weights should range between 1 and 5. Running the analysis using Weights outside these ranges might create an unreadable map." & vbNewLine & "Would you like to continue?", "Invalid Data", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                                If drc = DialogResult.No Then
                                    Throw New Exception("No Message")
                                End If
                            End If
                        Next
                    Next
                Else
                    Exit Sub
                End If
            ElseIf rngInput = False Then
                Exit Sub
            End If
            'Part 2
            '-- 3rd question --
            System.Diagnostics.Trace.WriteLine("    Selecting Vertical Ratings Range " & Now.ToString("H:mm:ss:ffff"))
            System.Diagnostics.Trace.Flush()
            sMessage = "Please select Cell Range for Vertical Axis Ratings." & vbNewLine & vbNewLine & _
                    "The first column should contain Vertical Factor Labels, and the first row should contain Item Labels (e.g., business units, products)."
            If bFirstRun = True Then
                rngInput = xlApp.InputBox(Prompt:=sMessage, Title:="GE Matrix", Type:=8)
            Else
                ' Uses the vertical ratings label on the hidden sheet to find the saved default
                ' address.
                rngFind = wrksheetHidden.Cells.Find(VerticalRatings).Offset(0, 1)
                sDefaultRange = rngFind.Value
                rngInput = xlApp.InputBox(sMessage, , sDefaultRange, , , sInstallPath, nMaxField, 8)
            End If
            If TypeOf rngInput Is Excel.Range Then
                If IsNothing(rngInput) = False Then
                    ' Same three-column minimum as the horizontal ratings: one label column plus
                    ' at least two items.
                    If CType(rngInput, Excel.Range).Columns.Count <= 2 Then
                        MsgBox("Please select at least two columns of data along with row and column headings.", MsgBoxStyle.Exclamation, "Aborting...")
                        Exit Sub
                    End If
                    'save this range
                    SelcellRng.sVerticalRatings = "''" & rngInput.Worksheet.Name & "'!" & rngInput.Address.ToString
                    ' Only the vertical factor count is taken from this range; iItems keeps the
                    ' value computed from the horizontal ratings.
                    iVerFactors = rngInput.Rows.Count - 1
                    rngVerRatings = rngInput
                    System.Diagnostics.Trace.WriteLine("    Selected Vertical Ratings Range " & Now.ToString("H:mm:ss:ffff"))
                    System.Diagnostics.Trace.Flush()

                    ' Skips the header row and the label column, the same way as the horizontal
                    ' ratings loop.
                    For i = 2 To rngVerRatings.Columns.Count
                        For j = 2 To rngVerRatings.Rows.Count
                            DataIntegrity.ValidateRange(CType(xlApp, Excel.Application), CType(wbOrig, Excel.Workbook), wbOrig.Worksheets(rngInput.Worksheet.Name), rngVerRatings.Item(j, i), False)
                            If DataIntegrity.IsNumberOutOfRange(CType(xlApp, Excel.Application) _
                                , CType(wbOrig, Excel.Workbook) _
                                , wbOrig.Worksheets(rngInput.Worksheet.Name) _
                                , rngVerRatings.Item(j, i) _
                                , 1.0#, 5.0#, False) = True Then
                                drc = MessageBox.Show("All Vertical Ratings should range between 1 and 5. Running the analysis using Ratings outside these ranges might create an unreadable map." & vbNewLine & "Would you like to continue?", "Invalid Data", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                                If drc = DialogResult.No Then
                                    Throw New Exception("No Message")
                                End If
                            End If
                        Next
                    Next
                Else
                    Exit Sub
                End If
            ElseIf rngInput = False Then
                Exit Sub
            End If
            '-- 4th question --
            System.Diagnostics.Trace.WriteLine("    Selecting Vertical Weights Range " & Now.ToString("H:mm:ss:ffff"))
            System.Diagnostics.Trace.Flush()
            sMessage = "Please select Cell Range for Vertical Axis Weights." & vbNewLine & vbNewLine & _
                    "The first row should contain Weight Labels."
            ' Tested as a plain Boolean here, with the same meaning as the explicit "= True"
            ' checks on the other prompts.
            If bFirstRun Then
                rngInput = xlApp.InputBox(Prompt:=sMessage, Title:="GE Matrix", Type:=8)
            Else
                rngFind = wrksheetHidden.Cells.Find(VerticalWeights).Offset(0, 1)
                sDefaultRange = rngFind.Value
                rngInput = xlApp.InputBox(sMessage, , sDefaultRange, , , sInstallPath, nMaxField, 8)
            End If

            If TypeOf rngInput Is Excel.Range Then
                If IsNothing(rngInput) = False Then
                    If CType(rngInput, Excel.Range).Columns.Count < 1 Then
                        MsgBox("Please select at least two columns of data along with column headings.", MsgBoxStyle.Exclamation, "Aborting...")
                        Exit Sub
                    End If
                    'save this range
                    SelcellRng.sVerticalWeights = "''" & rngInput.Worksheet.Name & "'!" & rngInput.Address.ToString
                    ' Overwrites the count taken from the horizontal weights, so after this line
                    ' iWeights reflects the vertical weights selection.
                    iWeights = rngInput.Columns.Count

                    rngVerWeights = rngInput
                    System.Diagnostics.Trace.WriteLine("    Selected Vertical Weights Range " & Now.ToString("H:mm:ss:ffff"))
                    System.Diagnostics.Trace.Flush()

                    ' As with the horizontal weights, every column is data and only the first row
                    ' is skipped.
                    For i = 1 To rngVerWeights.Columns.Count
                        For j = 2 To rngVerWeights.Rows.Count
                            DataIntegrity.ValidateRange(CType(xlApp, Excel.Application), CType(wbOrig, Excel.Workbook), wbOrig.Worksheets(rngInput.Worksheet.Name), rngVerWeights.Item(j, i), False)
                            If DataIntegrity.IsNumberOutOfRange(CType(xlApp, Excel.Application) _
                                , CType(wbOrig, Excel.Workbook) _
                                , wbOrig.Worksheets(rngInput.Worksheet.Name) _
                                , rngVerWeights.Item(j, i) _
                                , 1.0#, 5.0#, False) = True Then
                                drc = MessageBox.Show("All Vertical Weights should range between 1 and 5. Running the analysis using Weights outside these ranges might create an unreadable map." & vbNewLine & "Would you like to continue?", "Invalid Data", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                                If drc = DialogResult.No Then
                                    Throw New Exception("No Message")
                                End If
                            End If
                        Next
                    Next
                Else
                    Exit Sub
                End If
            ElseIf rngInput = False Then
                Exit Sub
            End If
            '-- 5th question --
            System.Diagnostics.Trace.WriteLine("    Selecting Market Sizes Range " & Now.ToString("H:mm:ss:ffff"))
            System.Diagnostics.Trace.Flush()
            sMessage = "Please select Cell Range for Market Sizes." & vbNewLine & vbNewLine & _
                "The first row should contain Item Labels (e.g., business units, products).  The second row should contain Market Sizes.  The first column should contain the first market size."
            If bFirstRun = True Then
                rngInput = xlApp.InputBox(Prompt:=sMessage, Title:="GE Matrix", Type:=8)
            Else
                ' Uses the market sizes label on the hidden sheet to find the saved default
                ' address.
                rngFind = wrksheetHidden.Cells.Find(MarketSizes).Offset(0, 1)
                sDefaultRange = rngFind.Value
                rngInput = xlApp.InputBox(sMessage, , sDefaultRange, , , sInstallPath, nMaxField, 8)
            End If

            ' Unlike the other four ranges, market sizes have no minimum column count.
            If TypeOf rngInput Is Excel.Range Then
                If IsNothing(rngInput) = False Then
                    'save this range
                    SelcellRng.sMarketSizes = "''" & rngInput.Worksheet.Name & "'!" & rngInput.Address.ToString
                    rngMarketSizes = rngInput
                    System.Diagnostics.Trace.WriteLine("    Selected Market Sizes Range " & Now.ToString("H:mm:ss:ffff"))
                    System.Diagnostics.Trace.Flush()
                    ' Row 1 holds item labels and is skipped; every column, including the first,
                    ' is checked as data.
                    For i = 1 To rngMarketSizes.Columns.Count
                        For j = 2 To rngMarketSizes.Rows.Count
                            DataIntegrity.ValidateRange(CType(xlApp, Excel.Application), CType(wbOrig, Excel.Workbook), wbOrig.Worksheets(rngInput.Worksheet.Name), rngMarketSizes.Item(j, i), False)
                            ' Market sizes use a wider range, 1 to 20, than the ratings and
                            ' weights.
                            If DataIntegrity.IsNumberOutOfRange(CType(xlApp, Excel.Application) _
                                , CType(wbOrig, Excel.Workbook) _
                                , wbOrig.Worksheets(rngInput.Worksheet.Name) _
                                , rngMarketSizes.Item(j, i) _
                                , 1.0#, 20.0#, False) = True Then
                                drc = MessageBox.Show("All Market Sizes should range between 1 and 20. Running the analysis using Market Sizes outside these ranges might create an unreadable map." & vbNewLine & "Would you like to continue?", "Invalid Data", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                                If drc = DialogResult.No Then
                                    Throw New Exception("No Message")
                                End If
                            End If
                        Next
                    Next

                Else
                    Exit Sub
                End If
            ElseIf rngInput = False Then
                Exit Sub
            End If
            ' Logs both inputs to the save decision so a skipped save can be explained from the
            ' trace.
            System.Diagnostics.Trace.WriteLine("GE0200: readonly = " & bIsReadOnly)
            System.Diagnostics.Trace.WriteLine("GE0201: SaveChoice  = " & frmAnalysis.chk_SaveChoice.Checked)
            System.Diagnostics.Trace.Flush()
            ' Addresses are saved only when the workbook is writable and the user ticked the save
            ' option on the form.
            If (Not bIsReadOnly) And frmAnalysis.chk_SaveChoice.Checked Then
                System.Diagnostics.Trace.WriteLine("GE0202:  Saving results")
                System.Diagnostics.Trace.Flush()

                ' On a first run there is no sheet yet, so one is added and given HiddenSheetName;
                ' the lookup at the start of the next run then finds it.
                If bFirstRun = True Then
                    System.Diagnostics.Trace.WriteLine("    Adding worksheet for hidden sheet " & Now.ToString("H:mm:ss:ffff"))
                    System.Diagnostics.Trace.Flush()
                    wrksheetHidden = wbOrig.Worksheets.Add
                    System.Diagnostics.Trace.WriteLine("    Added worksheet for hidden sheet " & Now.ToString("H:mm:ss:ffff"))
                    System.Diagnostics.Trace.Flush()

                    'Make Sure this worksheet has the correct name, and hide the worksheet 
                    wrksheetHidden.Name = HiddenSheetName
                    ' Hidden so the stored addresses stay out of the user's view while the
                    ' workbook still saves them.
                    wrksheetHidden.Visible = Excel.XlSheetVisibility.xlSheetHidden

                    System.Diagnostics.Trace.WriteLine("    Modified worksheet for hidden sheet " & Now.ToString("H:mm:ss:ffff"))
                    System.Diagnostics.Trace.Flush()
                    ' Sets the width of the sheet's first column.
                    wrksheetHidden.Columns("A:A").ColumnWidth = 2 ' set the first column so it's not too big or small
                End If

                ' Guards the write on the rerun path too, where the sheet came from the earlier
                ' lookup.
                If IsNothing(wrksheetHidden) = False Then
                    ' Writes the addresses gathered in SelcellRng, so the next run offers them as
                    ' InputBox defaults.
                    WriteCellRanges(wrksheetHidden, SelcellRng) 'write the cell ranges to the hidden sheet
                End If
            Else
                ' Without a save, an existing hidden sheet keeps the addresses from the last saved
                ' run.
                System.Diagnostics.Trace.WriteLine("GE0202: Not saving.")
            End If

            ' Must run before the paste steps, which look up their target ranges in wb.
            StartCreation()
            System.Diagnostics.Trace.WriteLine("    Copying the original data to the newly created workbook/template " & Now.ToString("H:mm:ss:ffff"))
            System.Diagnostics.Trace.Flush()
            ' Copy and paste (values only) the original data into the calculation workbook
            'Do A-1
            AfromA = GetRangeFromAddress(CType(wb, Excel.Workbook), cellRng.sHorizontalRatings.Replace("'", ""))
            ' Pasting values only carries the numbers across without the source cells' formulas or
            ' formatting.
            rngHorRatings.Copy()
            AfromA.PasteSpecial(Microsoft.Office.Interop.Excel.XlPasteType.xlPasteValues)
            ' Clears copy mode after each paste so every copy starts fresh and no marquee is left
            ' on the user's sheet.
            xlApp.CutCopyMode = False

            AtoB = GetRangeFromAddress(CType(wb, Excel.Workbook), cellRng.sHorizontalWeights.Replace("'", ""))
            rngHorWeights.Copy()
            AtoB.PasteSpecial(Microsoft.Office.Interop.Excel.XlPasteType.xlPasteValues)
            xlApp.CutCopyMode = False
            'Part 2
            'Do B-1
            AfromA = GetRangeFromAddress(CType(wb, Excel.Workbook), cellRng.sVerticalRatings.Replace("'", ""))
            rngVerRatings.Copy()
            AfromA.PasteSpecial(Microsoft.Office.Interop.Excel.XlPasteType.xlPasteValues)
            xlApp.CutCopyMode = False

            ' The vertical weights are pasted into the address held in cellRng for them.
            AtoB = GetRangeFromAddress(CType(wb, Excel.Workbook), cellRng.sVerticalWeights.Replace("'", ""))
            rngVerWeights.Copy()
            AtoB.PasteSpecial(Microsoft.Office.Interop.Excel.XlPasteType.xlPasteValues)
            xlApp.CutCopyMode = False
            'Do 5th
            AfromA = GetRangeFromAddress(CType(wb, Excel.Workbook), cellRng.sMarketSizes.Replace("'", ""))
            rngMarketSizes.Copy()
            AfromA.PasteSpecial(Microsoft.Office.Interop.Excel.XlPasteType.xlPasteValues)
            xlApp.CutCopyMode = False
            System.Diagnostics.Trace.WriteLine("    Copyied the original data to the newly created workbook/template " & Now.ToString("H:mm:ss:ffff"))
            System.Diagnostics.Trace.Flush()
            ' Runs only after all five ranges have been pasted, so the computation sees the user's
            ' values.
            StartComputing(bDemo)


        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine("    Exception in GEAnalysis::RunAnalysis:")
            System.Diagnostics.Trace.WriteLine(ex.ToString())
            System.Diagnostics.Trace.Flush()
            ' Exceptions raised when the user answers No to an out-of-range warning are logged
            ' only; any other error is also shown to the user.
            If (ex.Message <> "No Message") Then
                MsgBox(ex.Message)
            End If
        Finally
            ' Runs on every path, including cancels and errors, so Excel's screen updating is
            ' switched back on.
            xlApp.ScreenUpdating = True

        End Try

    End Sub

End Class
