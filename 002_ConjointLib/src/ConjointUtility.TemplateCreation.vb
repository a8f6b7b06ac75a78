Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop

Partial Public Class ConjointUtility

    ' Template for Data Collection will be different, depending on the method of data collection chosen:
    '   Bundle of Ratings template: needs a column range within the Study Design
    '   Self-explicated template: no range in the Study Design
    ' One template works for single and multiple respondents.

    Public Shared Function GenerateDefaultStudyDesignTemplate(ByRef result As StudyDesign, ByVal numAttribs As Integer, ByVal maxLevels As Integer) As Boolean

        ' Create some blank attributes and levels
        For numAttr As Integer = 1 To numAttribs

            ' Add the attribute to the study design
            If Not result.AddAttribute("Enter attribute " & numAttr.ToString & " here", 0) Then
                ' A failed attribute returns False, but a failed level below throws with the
                ' design's diagnostic, so callers must handle both.
                Return False
            End If

            ' Add levels for this attribute
            For numLevel As Integer = 1 To maxLevels

                ' Only the first two levels get placeholder text, whatever maxLevels is; the loop
                ' adds nothing past level 2.
                If numLevel <= 2 Then
                    ' AddLevel takes a zero-based attribute index, while the text numbers
                    ' attributes from 1.
                    If Not result.AddLevel(numAttr - 1, "Enter level " & numLevel.ToString & " for attribute " & numAttr.ToString & " here") Then
                        Throw New Exception(result.getDiag)
                    End If
                End If

            Next numLevel
        Next numAttr

        Return True

    End Function

    ' Creates the design template, with an option of also creating a data collection template
    ' applicationObject is the Excel.Application object
    Public Shared Sub CreateStudyDesignTemplate(ByVal applicationObject As Object)

        Dim rangeToCopyTo As Object
        Dim designWb As Object

        Dim showDataCollectionTemplate As Boolean
        Dim maxPCsAllowed As Integer
        Dim includeOrdering As Boolean

        Dim mySD As New StudyDesign

        Dim newTemplateWorksheet As Object

        Try

            ' Ask if the user wants to create a data collection template
            If Not RunWizard(mySD, maxPCsAllowed, includeOrdering, showDataCollectionTemplate) Then
                ' The wizard was cancelled, so no workbook or sheet is created.
                Exit Sub
            End If

            Trace.WriteLine("    Conjoint:  creating Design Template")
            Trace.Flush()

            ' Create a workbook for the templates, or activate existing template workbook,
            ' and create a sheet for the Design template
            designWb = AddWorkbook(applicationObject, "Conjoint Template", "", HiddenSheetName)
            ' The design always goes on the first sheet of the template workbook.
            newTemplateWorksheet = designWb.Sheets(1)

            ' Write and save the attributes and levels
            rangeToCopyTo = WriteStudyDesignTemplate(applicationObject, newTemplateWorksheet, mySD, maxPCsAllowed, 2, includeOrdering, True)

            ' Also write an ordering template, if necessary
            '
            ' And save an indication to the hidden sheet on whether ordering is included in the study design
            If shouldUseOrdering(mySD, includeOrdering) Then
                ' The flag is written to whichever workbook is active after AddWorkbook.
                WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "ordering", 1)
                ' This must follow WriteStudyDesignTemplate, because it places the ordering using
                ' the range that call returned.
                WriteStudyDesignOrdering(applicationObject, newTemplateWorksheet, mySD, maxPCsAllowed, 2, True, rangeToCopyTo)
            Else
                WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "ordering", 0)
            End If

            If showDataCollectionTemplate Then
                CreateDataCollectionTemplate(applicationObject)
            End If

        Catch ex As System.Exception
            ' Errors are shown and traced here and not rethrown, so callers never see them.
            MsgBox(ex.Message)
            Trace.WriteLine(ex.Message)
            Trace.WriteLine(ex.ToString)
            Trace.WriteLine(ex.StackTrace)
            Trace.Flush()
        End Try

    End Sub

    ' Brings up the dialog for Data Collection Template Generation
    Public Shared Sub CreateDataCollectionTemplate(ByVal applicationObject As Object)

        Dim MyDialog As New frmGenDataCollTmpl
        Dim rangeToGetDesignFrom As Object
        Dim rangeToGetOrderingFromObject As Object
        Dim studyDesignWb As Object
        Dim i As Int32
        Dim myStudyDesign As New StudyDesign
        Dim conj32Return(,) As String
        Dim respondentNames() As String
        Dim solutionWeightsRangeObject As Excel.Range
        Dim rangeToGetDesignFromString As String
        Dim previousResponse As Integer
        Dim rangeToGetOrderingFromString As String

        Trace.WriteLine("    Conjoint:  creating Data Collection Template")
        Trace.Flush()

        Try

        ' Default to showing the options from the last run of the add-in
        previousResponse = ReadNumberFromHiddenSheet(applicationObject.ActiveWorkbook, "method")
        ' 1 means ratings and 0 means self-explicated; with nothing stored, ratings is the
        ' default.
        If previousResponse = hiddenwsNoValue Or previousResponse = 1 Then
            MyDialog.rbRatings.Checked = True
        ElseIf previousResponse = 0 Then
            MyDialog.rbSelfExplicated.Checked = True
        End If

        previousResponse = ReadNumberFromHiddenSheet(applicationObject.ActiveWorkbook, "num respondents")
        If previousResponse = hiddenwsNoValue Then
            MyDialog.numerNumResp.Value = 5
        Else
            ' A stored count outside the control's Minimum..Maximum makes this assignment throw,
            ' and it is outside any Try.
            MyDialog.numerNumResp.Value = previousResponse
        End If

        previousResponse = ReadNumberFromHiddenSheet(applicationObject.ActiveWorkbook, "ordering")
        If previousResponse = 1 Then
            MyDialog.cbIncludeOrdering.Checked = True
        Else ' previous response could be 0 or hiddenwsNoValue
            MyDialog.cbIncludeOrdering.Checked = False
        End If

        If MyDialog.ShowDialog = Windows.Forms.DialogResult.OK Then

            Try
                ' Get the Study Design from a worksheet
                Dim myprompt As String = "Please select the Cell Range for Study Design." & vbCr _
                    & "The first column should contain Attribute Names, the next columns should contain Attribute Levels."

                rangeToGetDesignFromString = ReadRangeFromHiddenSheet(applicationObject.ActiveWorkbook, "study design")
                If rangeToGetDesignFromString Is Nothing Then
                    ' Type 8 makes Excel return a cell reference; an exception here closes the
                    ' dialog and exits without a message.
                    rangeToGetDesignFrom = applicationObject.InputBox(myprompt, "Conjoint Analysis", , , , , , 8)
                Else
                    ' The "=" prefix lets Excel take the saved address as the preselected
                    ' reference.
                    rangeToGetDesignFrom = applicationObject.InputBox(myprompt, "Conjoint Analysis", "=" & rangeToGetDesignFromString, , , , , 8)
                End If

            Catch ex As Exception
                Exit Sub
            End Try

            ' Choices are saved before the design is read or validated, so a rejected selection is
            ' still remembered.
            If MyDialog.chkSaveChoices.Checked Then
                ' If requested, save the past choices to the hidden sheet
                WriteRangeToHiddenSheet(applicationObject.ActiveWorkbook, "study design", rangeToGetDesignFrom)
                If MyDialog.rbSelfExplicated.Checked Then
                    WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "method", 0)
                Else
                    WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "method", 1)
                End If
                WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "num respondents", Convert.ToInt32(MyDialog.numerNumResp.Value))
                If MyDialog.cbIncludeOrdering.Checked Then
                    WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "ordering", 1)
                Else
                    WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "ordering", 0)
                End If
            End If

            ' Read in the design
            If Not CopyFromRangeToStudyDesign(myStudyDesign, rangeToGetDesignFrom, MyDialog.cbIncludeOrdering.Checked) Then
                Exit Sub
            End If

            ' Get the ordering, if required
            If MyDialog.cbIncludeOrdering.Checked Then
                Try
                    ' Get the Study Design ordering
                    Dim myprompt As String = "Please select the Cell Range for Study Design Ordering."
                    rangeToGetOrderingFromString = ReadRangeFromHiddenSheet(applicationObject.ActiveWorkbook, "study design ordering")
                    If rangeToGetOrderingFromString Is Nothing Then
                        rangeToGetOrderingFromObject = applicationObject.InputBox(myprompt, "Conjoint Analysis", , , , , , 8)
                    Else
                        rangeToGetOrderingFromObject = applicationObject.InputBox(myprompt, "Conjoint Analysis", "=" & rangeToGetOrderingFromString, , , , , 8)
                    End If
                Catch ex As Exception
                    Exit Sub
                End Try

                ' Read in the ordering
                If Not CopyFromRangeToStudyDesignOrdering(myStudyDesign, rangeToGetOrderingFromObject) Then
                    Exit Sub
                End If
            End If

            ' Check the design for any problems
            If Not myStudyDesign.IsValid Then
                MsgBox(myStudyDesign.getDiag)
                Exit Sub
            End If

            ' Create a workbook for the templates, or activate existing template workbook,
            ' and create a sheet for the Design template.
            studyDesignWb = AddWorkbook(applicationObject, "Conjoint Template", "", HiddenSheetName)
            Dim newTemplateWorksheet As Object = studyDesignWb.Sheets(1)

            ' Write and save the attributes and levels.
            rangeToGetDesignFrom = WriteStudyDesignTemplate(applicationObject, newTemplateWorksheet, myStudyDesign, -1, 2, MyDialog.cbIncludeOrdering.Checked, True)

            ' Also write out an ordering template, if necessary
            ' And save an indication to the hidden sheet on whether ordering is included in the study design
            If shouldUseOrdering(myStudyDesign, MyDialog.cbIncludeOrdering.Checked) Then
                ' This flag is written even when chkSaveChoices is unchecked.
                WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "ordering", 1)
                WriteStudyDesignOrdering(applicationObject, newTemplateWorksheet, myStudyDesign, -1, 2, True, rangeToGetDesignFrom)
            Else
                WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "ordering", 0)
            End If

            ' Create the array of respondent names
            ReDim respondentNames(Convert.ToInt32(System.Decimal.Subtract(MyDialog.numerNumResp.Value, Decimal.One)))

            For i = 0 To Convert.ToInt32(Decimal.Subtract(MyDialog.numerNumResp.Value, Decimal.One))
                ' Names run from 1, e.g. index 0 becomes "Respondent 1".
                respondentNames(i) = "Respondent " & (i + 1).ToString(System.Globalization.CultureInfo.CurrentCulture)
            Next i

            ' Draw out the Data Collection Template
            If MyDialog.rbSelfExplicated.Checked Then
                ' Write Self-Explicated template
                WriteSelfExplicated(applicationObject, newTemplateWorksheet, rangeToGetDesignFrom, _
                                myStudyDesign, Convert.ToInt32(MyDialog.numerNumResp.Value), Nothing, _
                                True, True, respondentNames)

            ElseIf MyDialog.rbRatings.Checked Then
                ' Write Ratings template
                ReDim conj32Return(1, 1)
                ' The method is recorded as ratings regardless of chkSaveChoices.
                WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "method", 1)
                ' If RunConj32 returns False, no bundles or ratings are written and nothing is
                ' reported here.
                If RunConj32(myStudyDesign, conj32Return) Then
                    ' WriteBundles returns the range that WriteRatings builds the respondent
                    ' ratings against.
                    solutionWeightsRangeObject = WriteBundles(applicationObject, newTemplateWorksheet, _
                        rangeToGetDesignFrom, myStudyDesign, conj32Return, True)
                    WriteRatings(applicationObject, newTemplateWorksheet, solutionWeightsRangeObject, Convert.ToInt32(MyDialog.numerNumResp.Value), _
                                 conj32Return, Nothing, True, True, respondentNames)
                End If

            End If
        End If

        Finally
        ' Disposes the dialog on every way out: the normal path, a cancelled dialog, an early exit
        ' and any error.
        MyDialog.Dispose()
        End Try

    End Sub

End Class
