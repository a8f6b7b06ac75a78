' Runs the part-worth estimation command. It fills the dialog with the previous run's choices from
' the hidden sheet, asks for worksheet ranges, and validates them. It then computes part worths by
' the self-explicated path or the ratings path and writes a new workbook. Every range prompt is
' prefilled with the address last saved under its own key on the hidden sheet. A single
' StudyDesign object is built first and then shared by every validator, reader and writer. An
' exception while prompting, or a False return from a reader, validator or RunUtil, ends the
' command before any output workbook is created. Otherwise sheet 1 gets the part worths and sheet
' 2 gets a copy of the inputs with a note.
Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop

Partial Public Class ConjointUtility

    ' Purpose   : Estimate preference part-worths using either a decompositional (ratings) method
    '              or a self-explication method.
    ' Inputs    : Conjoint Data workbook, including hidden sheet with data and saved preferences,
    '              study definition data
    ' Outputs   : Preference Part Worths, Data used to estimate part worths, study definition data
    ' Processing:
    '   0. Get user input using a dialog box.
    '   A. If Self-explicated then
    '       1. Read range for study definition (attributes and levels)
    '       2. Read range for study definition ordering (if requested)
    '       3. Validate study definition
    '       4. Read range for respondents' self-reported preferences
    '       5. Validate self-reported preferences
    '       6. Save inputs to hidden workbook, if requested
    '       B. Generate preference part worths
    '       C. Add Self Explicated and Preference Part Worths workbooks
    '   Else (i.e. Decompositional) then
    '       1. Read range for the bundles
    '       2. Read range for study definition (attributes and levels)
    '       3. Read range for study definition ordering (if requested)
    '       4. Validate study definition
    '       5. Validate bundles
    '       6. Read range for respondents' ratings
    '       7. Validate ratings
    '       8. Save inputs to hidden workbook, if requested
    '       B. Generate utilities for bundles
    '       C. Add Respondents' Ratings and Utilities of Bundles workbooks
    '   Endif
    '   D. Update output workbook:
    '       3. Add Preference Part Worths workbook

    Public Shared Sub EstPrefPartWorths(ByVal applicationObject As Object, ByVal bDemo As Boolean)

        ' The dialog's radio buttons and checkboxes are the only options read after ShowDialog, so
        ' every later branch depends on their state.
        Dim dlgUserinput As New frmEstPrefPW
        Dim iMethod As Integer
        ' Captured before any prompting, so the timestamp written on sheet 2 shows when the
        ' command started, not when writing finished.
        Dim dateToday As Date
        Dim iFirstCol As Integer
        ' Assigned by AddWorkbook in each branch; the footer after the branches dereferences it
        ' for Sheets(2).
        Dim objUtilityWorkbook As Object

        ' Filled by GenerateSelfExplicatedPartWorths or RunUtil; UBound of its first dimension
        ' plus one is passed to the writers as a row count, so that dimension is zero-based.
        Dim arrayRatings(,) As Double = Nothing

        objUtilityWorkbook = Nothing
        Trace.WriteLine("    Conjoint:  Estimating Preference Part Worths")
        Trace.Flush()

        Trace.WriteLine("CU_EPPW00010")

        ' Processing parameters
        dateToday = Now

        ' Read defaults
        iMethod = ReadNumberFromHiddenSheet(applicationObject.ActiveWorkbook, "method")
        ' With no stored method, ratings is selected here, and the If below also falls to its Else
        ' for that value, so only a stored 0 selects self-explicated.
        If (iMethod = hiddenwsNoValue) Then
            dlgUserinput.rbRatings.Checked = True
        End If
        If (iMethod = 0) Then
            dlgUserinput.rbSelfExplicated.Checked = True
        Else
            dlgUserinput.rbRatings.Checked = True
        End If
        ' A stored 1 or no stored value checks the box and a stored 0 clears it; any other number
        ' leaves the dialog's own default.
        iFirstCol = ReadNumberFromHiddenSheet(applicationObject.ActiveWorkbook, "first col")
        If (iFirstCol = hiddenwsNoValue) Then
            dlgUserinput.chkFirstColumn.Checked = True
        ElseIf (iFirstCol = 0) Then
            dlgUserinput.chkFirstColumn.Checked = False
        ElseIf (iFirstCol = 1) Then
            dlgUserinput.chkFirstColumn.Checked = True
        End If
        ' Unlike the first-column setting, ordering is checked only on a stored 1, so a missing
        ' value clears it.
        Dim iOrderingRep As Integer = ReadNumberFromHiddenSheet(applicationObject.ActiveWorkbook, "ordering")
        If (iOrderingRep = 1) Then
            dlgUserinput.chkOrdering.Checked = True
        Else
            dlgUserinput.chkOrdering.Checked = False
        End If

        ' Get user input
        Trace.WriteLine("CU_EPPW00099")
        ' If the dialog is not confirmed, nothing is prompted or written and only the closing
        ' trace runs.
        If (dlgUserinput.ShowDialog = Windows.Forms.DialogResult.OK) Then
            ' Filled first with attributes and levels, then with the optional ordering, before
            ' IsValid is checked; both branches reuse it afterwards.
            Dim objStudyDesign As New StudyDesign

            Trace.WriteLine("CU_EPPW00100")
            ' If copy over ranges
            Dim sInputRangeDefault As String
            Dim objInputRange As Object
            Try
                ' A Nothing result means no address was saved, which selects the prompt without a
                ' default.
                sInputRangeDefault = ReadRangeFromHiddenSheet(applicationObject.ActiveWorkbook, "study design")
                Dim sTitle As String = "Please select the Cell Range for Study Design." & vbCr & "The first column should contain Attribute Names, the next columns should contain Attribute Levels."
                If (sInputRangeDefault Is Nothing) Then
                    ' Type 8 makes the application's InputBox return a cell range that the user
                    ' selects. The saved address is passed with a leading "=" so the prompt treats
                    ' the default as a reference.
                    objInputRange = applicationObject.InputBox(sTitle, "Conjoint Analysis", , , , , , 8)
                Else
                    objInputRange = applicationObject.InputBox(sTitle, "Conjoint Analysis", "=" & sInputRangeDefault, , , , , 8)
                End If
            Catch excpt As Exception
                ' Any exception from reading the default or prompting ends the command quietly;
                ' nothing has been written at this point.
                Exit Sub
            End Try

            ' Read the cell range for study design
            If (Not CopyFromRangeToStudyDesign(objStudyDesign, objInputRange, dlgUserinput.chkOrdering.Checked)) Then
                ' The ordering checkbox state is also handed to this reader. A False return stops
                ' the command before the ordering prompt.
                Exit Sub
            End If

            ' Attribute ordering
            Trace.WriteLine("CU_EPPW00200")
            Dim objOrderingInputRange As Object
            ' The ordering range is requested only when the box is checked, and it is merged into
            ' the same objStudyDesign.
            If (dlgUserinput.chkOrdering.Checked) Then
                Try
                    Dim sTitle As String = "Please select the Cell Range for Study Design Ordering."
                    sInputRangeDefault = ReadRangeFromHiddenSheet(applicationObject.ActiveWorkbook, "study design ordering")
                    If (sInputRangeDefault Is Nothing) Then
                        objOrderingInputRange = applicationObject.InputBox(sTitle, "Conjoint Analysis", , , , , , 8)
                    Else
                        objOrderingInputRange = applicationObject.InputBox(sTitle, "Conjoint Analysis", "=" & sInputRangeDefault, , , , , 8)
                    End If
                Catch excpt As Exception
                    Exit Sub
                End Try

                ' Copy from range
                If (Not CopyFromRangeToStudyDesignOrdering(objStudyDesign, objOrderingInputRange)) Then
                    Exit Sub
                End If
            End If

            ' Validate study design
            Trace.WriteLine("CU_EPPW00300")
            ' Validation runs after any ordering is merged, so IsValid sees the complete design;
            ' getDiag supplies the text of the message box.
            If (Not objStudyDesign.IsValid) Then
                ' Display warning msg
                MsgBox(objStudyDesign.getDiag)
                Exit Sub
            End If

            Dim iCol As Integer
            Dim iRow As Integer

            Trace.WriteLine("CU_EPPW00400")
            If (dlgUserinput.rbSelfExplicated.Checked) Then
                ' Self-explicated method

                ' Initialize
                Dim saRepIds() As String = Nothing
                ' Filled by ReadSelfExplicated together with saRepIds; its first-dimension UBound
                ' plus one later sets the row count for WriteSelfExplicated.
                Dim iaSelfRatings(,) As Double = Nothing

                Trace.WriteLine("CU_EPPW01000")
                ' If copy over ranges
                Dim objPrefRange As Object
                Try
                    sInputRangeDefault = ReadRangeFromHiddenSheet(applicationObject.ActiveWorkbook, "self explicated")
                    Dim sTitle As String = "Please select the Cell Range for Respondents' Self-Reported Preferences."
                    ' The same first-column flag changes the prompt text and is passed to both the
                    ' validator and the reader.
                    If (dlgUserinput.chkFirstColumn.Checked) Then
                        sTitle = sTitle & vbCr & "The first column should contain Respondents' Ids."
                    End If
                    If (sInputRangeDefault Is Nothing) Then
                        objPrefRange = applicationObject.InputBox(sTitle, "Conjoint Analysis", , , , , , 8)
                    Else
                        objPrefRange = applicationObject.InputBox(sTitle, "Conjoint Analysis", "=" & sInputRangeDefault, , , , , 8)
                    End If
                Catch excpt As Exception
                    Exit Sub
                End Try

                ' Validate self-reported preferences
                If (Not ValidateSelfExplicated(objStudyDesign, objPrefRange, dlgUserinput.chkFirstColumn.Checked)) Then
                    ' The range is validated before it is read, so ReadSelfExplicated only runs on
                    ' input that passed ValidateSelfExplicated.
                    Exit Sub
                End If

                ' Read the self-explicated ratings
                If (Not ReadSelfExplicated(objStudyDesign, objPrefRange, dlgUserinput.chkFirstColumn.Checked, saRepIds, iaSelfRatings)) Then
                    Exit Sub
                End If

                ' Save user input to the hidden workbook
                If (dlgUserinput.chkSaveChoices.Checked) Then
                    ' Saved before generation and before objInputRange is replaced by the template
                    ' range, so the "study design" key stores the user's selection. Method 0 marks
                    ' the self-explicated path.
                    WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "method", 0)
                    If (dlgUserinput.chkFirstColumn.Checked) Then
                        WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "first col", 1)
                    Else
                        WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "first col", 0)
                    End If
                    If (dlgUserinput.chkOrdering.Checked) Then
                        WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "ordering", 1)
                    Else
                        WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "ordering", 0)
                    End If
                    WriteRangeToHiddenSheet(applicationObject.ActiveWorkbook, "study design", objInputRange)
                    WriteRangeToHiddenSheet(applicationObject.ActiveWorkbook, "self explicated", objPrefRange)
                End If

                ' Generate preference part worths
                GenerateSelfExplicatedPartWorths(objStudyDesign, iaSelfRatings, arrayRatings)

                ' Write out the method
                objUtilityWorkbook = AddWorkbook(applicationObject, "Part Worths", "Conjoint Data", HiddenSheetName)

                ' GenerateSelfExplicatedPartWorths has filled arrayRatings by now. The range
                ' returned by the template writer replaces objInputRange and becomes the anchor
                ' for the ordering and part-worth output on sheet 1.
                objInputRange = WriteStudyDesignTemplate(applicationObject, objUtilityWorkbook.Sheets(1), _
                    objStudyDesign, -1, 2, dlgUserinput.chkOrdering.Checked, True)

                ' Write ordering of attributes
                If (shouldUseOrdering(objStudyDesign, dlgUserinput.chkOrdering.Checked)) Then
                    ' The ordering flag is rewritten to match whether shouldUseOrdering allowed
                    ' ordering output. The footer later overwrites it from the checkbox alone.
                    WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "ordering", 1)

                    ' Ordering is placed relative to the template range returned just above.
                    WriteStudyDesignOrdering(applicationObject, objUtilityWorkbook.Sheets(1), objStudyDesign, -1, 2, True, objInputRange)
                Else
                    WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "ordering", 0)
                End If

                ' Write the part worths.
                WritePartworths(applicationObject, objUtilityWorkbook.Sheets(1), objInputRange, objStudyDesign, UBound(arrayRatings, 1) + 1, arrayRatings, False, Nothing, True, _
                    dlgUserinput.chkFirstColumn.Checked, saRepIds)

                ' Write study design
                objInputRange = WriteStudyDesignTemplate(applicationObject, objUtilityWorkbook.Sheets(2), objStudyDesign, -1, 6, dlgUserinput.chkOrdering.Checked, False)

                ' Write ordering of attributes
                If (shouldUseOrdering(objStudyDesign, dlgUserinput.chkOrdering.Checked)) Then
                    ' Sheet 2 gets its own template and anchor range, so the ordering decision is
                    ' repeated for it.
                    WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "ordering", 1)

                    WriteStudyDesignOrdering(applicationObject, objUtilityWorkbook.Sheets(2), objStudyDesign, -1, 6, True, objInputRange)
                Else
                    WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "ordering", 0)
                End If

                ' Write the self explicated.
                WriteSelfExplicated(applicationObject, objUtilityWorkbook.Sheets(2), objInputRange, objStudyDesign, UBound(iaSelfRatings, 1) + 1, iaSelfRatings, False, dlgUserinput.chkFirstColumn.Checked, saRepIds)
            ElseIf (dlgUserinput.rbRatings.Checked) Then
                ' Decompositional self ratings method

                ' Initialize
                Dim objBundle As Object
                ' Holds the user's selected ratings range; it is read, validated and saved to the
                ' hidden sheet, but the output writers do not use it.
                Dim objRatingsOut As Object
                ' saBundleIds and iaBundles come from ValidateBundles, and saRatingIds and
                ' arrayRatingsIn come from ValidateRatings.
                Dim saBundleIds(,) As String = Nothing
                Dim iaBundles(,) As Integer = Nothing
                Dim arrayRatingsIn(,) As Double = Nothing
                Dim saRepIds() As String = Nothing
                Dim saRatingIds() As String = Nothing
                Dim arrayRatingsRead(,) As Double
                Dim objActiveWorkbook As Object

                Trace.WriteLine("CU_EPPW02000")
                ' If copy over ranges
                Try
                    sInputRangeDefault = ReadRangeFromHiddenSheet(applicationObject.ActiveWorkbook, "bundles")
                    Dim sTitle As String = "Please select the Cell Range for Bundles used to collect data."
                    If (sInputRangeDefault Is Nothing) Then
                        objBundle = applicationObject.InputBox(sTitle, "Conjoint Analysis", , , , , , 8)
                    Else
                        objBundle = applicationObject.InputBox(sTitle, "Conjoint Analysis", "=" & sInputRangeDefault, , , , , 8)
                    End If
                Catch excpt As Exception
                    Exit Sub
                End Try

                ' Validate the bundles
                If (Not ValidateBundles(objStudyDesign, objBundle, iaBundles, saBundleIds, True, saRepIds)) Then
                    ' Besides checking the bundles, this call is the only source of the iaBundles
                    ' and saBundleIds used later by RunUtil, WriteBundles and WriteRatings.
                    Exit Sub
                End If

                Trace.WriteLine("CU_EPPW02100")
                ' If copy over ranges
                Try
                    sInputRangeDefault = ReadRangeFromHiddenSheet(applicationObject.ActiveWorkbook, "ratings")
                    Dim sTitle As String = "Please select the Cell Range for Respondents' Ratings."
                    If (dlgUserinput.chkFirstColumn.Checked) Then
                        ' With the first-column option set, the prompt tells the user that column
                        ' one holds respondent ids; the flag is also passed to ValidateRatings.
                        sTitle = sTitle & vbCr & "The first column should contain Respondents' Ids."
                    End If
                    If (sInputRangeDefault Is Nothing) Then
                        objRatingsOut = applicationObject.InputBox(sTitle, "Conjoint Analysis", , , , , , 8)
                    Else
                        objRatingsOut = applicationObject.InputBox(sTitle, "Conjoint Analysis", "=" & sInputRangeDefault, , , , , 8)
                    End If
                Catch excpt As Exception
                    Exit Sub
                End Try

                ' Validate the ratings
                If (Not ValidateRatings(objStudyDesign, objRatingsOut, dlgUserinput.chkFirstColumn.Checked, saRatingIds, arrayRatingsIn)) Then
                    ' This call is the only source of arrayRatingsIn and saRatingIds. The ratings
                    ' passed to RunUtil and WriteRatings come from here, not from the cell loop
                    ' below.
                    Exit Sub
                End If

                Trace.WriteLine("CU_EPPW02200")
                ' Read the ratings
                ReDim arrayRatingsRead(objRatingsOut.Rows.Count, objRatingsOut.Columns.Count)
                For iRow = 2 To objRatingsOut.Rows.Count
                    For iCol = 2 To objRatingsOut.Columns.Count
                        arrayRatingsRead(iRow, iCol) = objRatingsOut.Cells(iRow, iCol).Value
                    Next iCol
                Next iRow

                Trace.WriteLine("   Demo?  " & bDemo)
                Trace.Flush()
                If (bDemo) Then
                    objActiveWorkbook = applicationObject.ActiveWorkbook
                End If

                ' Call utility
                If (Not RunUtil(objStudyDesign, iaBundles, arrayRatingsIn, arrayRatings)) Then
                    Trace.WriteLine("CU_EPPW02395 Utility Fail -- exiting")
                    Exit Sub
                End If
                Trace.WriteLine("CU_EPPW02400 Utility Complete")

                ' Save user input to the hidden workbook
                If (dlgUserinput.chkSaveChoices.Checked) Then
                    ' Unlike the self-explicated path, choices are saved only after RunUtil
                    ' succeeds. The bundle and ratings addresses go under their own keys, and
                    ' method 1 marks the ratings path.
                    Trace.WriteLine("CU_EPPW02410 Saving choices")
                    WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "method", 1)
                    If (dlgUserinput.chkFirstColumn.Checked) Then
                        WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "first col", 1)
                    Else
                        WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "first col", 0)
                    End If
                    WriteRangeToHiddenSheet(applicationObject.ActiveWorkbook, "study design", objInputRange)
                    WriteRangeToHiddenSheet(applicationObject.ActiveWorkbook, "bundles", objBundle)
                    WriteRangeToHiddenSheet(applicationObject.ActiveWorkbook, "ratings", objRatingsOut)
                    If (dlgUserinput.chkOrdering.Checked) Then
                        WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "ordering", 1)
                    Else
                        WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "ordering", 0)
                    End If
                    Trace.WriteLine("CU_EPPW02495")
                End If

                Trace.WriteLine("CU_EPPW02500")
                ' Write workbooks with utilities
                objUtilityWorkbook = AddWorkbook(applicationObject, "Part Worths", "Conjoint Data", HiddenSheetName)
                ' The code below uses both Sheets(1) and Sheets(2), so the workbook from
                ' AddWorkbook must have at least two sheets.
                Trace.WriteLine("CU_EPPW02005: " & objUtilityWorkbook.Sheets.Count & " sheets")
                ' objInputRange still holds the user's study design selection until this line, so
                ' the save above must stay before it.
                objInputRange = WriteStudyDesignTemplate(applicationObject, objUtilityWorkbook.Sheets(1), objStudyDesign, -1, 2, dlgUserinput.chkOrdering.Checked, True)
                Trace.WriteLine("CU_EPPW02530")

                ' Write ordering of attributes
                If (shouldUseOrdering(objStudyDesign, dlgUserinput.chkOrdering.Checked)) Then
                    Trace.WriteLine("CU_EPPW02540")
                    WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "ordering", 1)

                    WriteStudyDesignOrdering(applicationObject, objUtilityWorkbook.Sheets(1), objStudyDesign, -1, 2, True, objInputRange)
                Else
                    WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "ordering", 0)
                End If

                Trace.WriteLine("CU_EPPW02550")
                ' The row count is the UBound plus one. For example, arrayRatings dimensioned (9,
                ' n) gives 10 rows, labelled with saRatingIds when the first-column option is on.
                WritePartworths(applicationObject, objUtilityWorkbook.Sheets(1), objInputRange, objStudyDesign, UBound(arrayRatings, 1) + 1, arrayRatings, False, Nothing, True, _
                    dlgUserinput.chkFirstColumn.Checked, saRatingIds)
                ' Write study design
                objInputRange = WriteStudyDesignTemplate(applicationObject, objUtilityWorkbook.Sheets(2), objStudyDesign, -1, 6, dlgUserinput.chkOrdering.Checked, False)

                ' Write ordering of attributes
                If (shouldUseOrdering(objStudyDesign, dlgUserinput.chkOrdering.Checked)) Then
                    WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "ordering", 1)

                    WriteStudyDesignOrdering(applicationObject, objUtilityWorkbook.Sheets(2), objStudyDesign, -1, 2, True, objInputRange)
                Else
                    WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "ordering", 0)
                End If

                ' Write the bundles.
                objBundle = WriteBundles(applicationObject, objUtilityWorkbook.Sheets(2), objInputRange, objStudyDesign, saBundleIds, False)

                ' Write the ratings.
                WriteRatings(applicationObject, objUtilityWorkbook.Sheets(2), objBundle, UBound(arrayRatings, 1) + 1, saBundleIds, arrayRatingsIn, False, dlgUserinput.chkFirstColumn.Checked, saRatingIds)
            End If

            ' add workbooks
            Trace.WriteLine("CU_EPPW10000")
            ' Runs after either branch. It records the method, first-column and ordering flags
            ' whether or not saving was requested, so the next run's dialog follows this run; only
            ' the range addresses depend on the save checkbox.
            If (dlgUserinput.rbRatings.Checked) Then
                WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "method", 1)
            ElseIf (dlgUserinput.rbSelfExplicated.Checked) Then
                WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "method", 0)
            End If
            If (dlgUserinput.chkFirstColumn.Checked) Then
                WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "first col", 1)
            Else
                WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "first col", 0)
            End If
            ' This value is the one that remains, replacing whatever the shouldUseOrdering blocks
            ' wrote earlier.
            If (dlgUserinput.chkOrdering.Checked) Then
                WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "ordering", 1)
            Else
                WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "ordering", 0)
            End If
            Dim objCell As Object
            ' The note starts at B2 of the input-copy sheet and moves down one cell per line
            ' through Offset(1, 0), filling B2 to B4.
            objCell = objUtilityWorkbook.Sheets(2).Range("B2")
            objCell.Value = "A copy of the data used to compute preference partworths is provided here for your convenience."
            With objCell.Font
                .Bold = True
                ' Colour index 3 is red in the default palette, so the warning lines stand out.
                .ColorIndex = 3
            End With
            objCell = objCell.Offset(1, 0)
            objCell.Value = "Updating the data here will NOT update the results."
            With objCell.Font
                .Bold = True
                .ColorIndex = 3
            End With
            objCell = objCell.Offset(1, 0)
            ' ToLongDateString and ToLongTimeString follow the current culture's long formats, so
            ' the text varies by locale.
            objCell.Value = "Workbook generated on " & dateToday.ToLongDateString & _
                ", " & dateToday.ToLongTimeString
            With objCell.Font
                .Bold = True
                .ColorIndex = 48
            End With

        End If
        ' Reached whether or not the dialog was confirmed; early Exit Sub returns skip it.
        Trace.WriteLine("CU_EPPW99999")

    End Sub


End Class
