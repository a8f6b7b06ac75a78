' Walks the user through a wizard that builds a new conjoint analysis template workbook from
' ranges in the active Excel workbook. A Do loop over a step counter shows three dialog stages:
' options with study design and partworth range picks, base product profiles, and optionally new
' product profiles. Yes and No results move forward and back, and Cancel leaves. Settings read
' from the hidden sheet pre-fill the dialogs and can be saved back. After the loop a workbook is
' created and its sections are written in order, each writer anchored on the range the previous
' one returned, and the option flags are then stored again.
Imports Microsoft.Office.Interop

Partial Public Class ConjointUtility

    ''' <summary>
    ''' applicationObject is late-bound, so ActiveWorkbook and InputBox are resolved at run time
    ''' against the host application's object model.
    ''' </summary>
    Public Shared Sub GenAnalysisTemplate(ByVal applicationObject As Object)

        Dim form As New frmGenAnalysisTmplOpts()
        Dim design As New StudyDesign()
        ' Wizard step: 0 is options and ranges, 1 is base profiles, 2 is new profiles, 4 ends the
        ' loop; 3 is never assigned, so the loop ends only on 4 or an Exit Sub.
        Dim rowIdx As Integer = 0

        Dim response As DialogResult

        Dim rangeDesign As Object
        Dim study As String
        Dim rangePartworths As Object
        Dim prompt As String
        Dim newRange As Object
        Dim profilesString() As String = Nothing

        Dim profiles As New ArrayList
        Dim newProfiles As New ArrayList

        Dim frmBaseProfiles As frmBaseEditProfiles

        ' Never reassigned, so both WriteProductProfiles calls receive False.
        Dim m_WeightsInPartworths = False
        Dim inclusion As Integer

        Dim rangeBaseProfiles As Object
        Dim rangeNewProfiles As Object

        Dim ratingScale(,) As Double = Nothing
        Dim respondentsWeights() As String = Nothing
        Dim newSheet As Object

        Trace.WriteLine("    Conjoint:  Generating Analysis Template ")
        Trace.Flush()

        ' Passed to WritePartworths and not read afterwards.
        Dim dummy As Boolean


        rowIdx = 0

        ' Read once, before the loop, so every return to step 0 resets chkInclusion from this
        ' stored value, including after the user changed it on an earlier pass.
        inclusion = ReadNumberFromHiddenSheet(applicationObject.ActiveWorkbook, "inclusion")
        Do While (rowIdx < 4)
            If rowIdx = 0 Then


                ' The design is rebuilt on each visit to step 0, so reselected ranges start from
                ' an empty design, while the profiles and newProfiles lists keep their contents
                ' across Back moves.
                design = New StudyDesign
                form.setApplicationObject(applicationObject)
                form.m_BaseRevenue = ReadDoubleFromHiddenSheet(applicationObject.ActiveWorkbook, "BaseRevenue")
                ' A negative stored revenue falls back to 100 before the dialog shows it.
                If form.m_BaseRevenue < 0 Then
                    form.m_BaseRevenue = 100
                End If
                If inclusion = 1 Then
                    form.chkInclusion.Checked = True
                Else
                    form.chkInclusion.Checked = False
                End If
                response = form.ShowDialog
                If response <> Windows.Forms.DialogResult.OK Then
                    Exit Sub
                End If

                design.m_BaseRevenue = form.m_BaseRevenue
                ' Excel InputBox type 8 asks for a cell range; a saved address is prefixed with
                ' "=" so the box opens with it preselected, and any exception here aborts the
                ' wizard.
                Try
                    study = ReadRangeFromHiddenSheet(applicationObject.ActiveWorkbook, "study design")
                    prompt = "Please select the Cell Range for Conjoint Study Design." + Chr(13) + "The first column should contain Attribute Names and the next columns should contain Attribute Levels."
                    If study Is Nothing Then
                        rangeDesign = applicationObject.InputBox(prompt, "Conjoint Analysis", , , , , , 8)
                    Else
                        rangeDesign = applicationObject.InputBox(prompt, "Conjoint Analysis", "=" & study, , , , , 8)
                    End If
                Catch ex As Exception
                    Exit Sub
                End Try
                If Not CopyFromRangeToStudyDesign(design, rangeDesign, False) Then
                    Exit Sub
                End If

                ' An invalid design shows its diagnostic text and ends the whole wizard, not just
                ' this step.
                If Not design.IsValid Then
                    MsgBox(design.getDiag())
                    Exit Sub
                End If

                Try
                    study = ReadRangeFromHiddenSheet(applicationObject.ActiveWorkbook, "partworths")
                    prompt = "Please select the Cell Range for Respondents' Preference Partworths."
                    If (form.chkFirstColumn.Checked) Then
                        prompt = prompt + Chr(13) + "The first column should contain Respondents' Ids."
                    End If
                    If study Is Nothing Then
                        rangePartworths = applicationObject.InputBox(prompt, "Conjoint Analysis", , , , , , 8)
                    Else
                        rangePartworths = applicationObject.InputBox(prompt, "Conjoint Analysis", "=" & study, , , , , 8)
                    End If
                Catch ex As Exception
                    Exit Sub
                End Try

                ' chkFirstColumn tells validation whether the first column holds ids rather than
                ' partworths.
                If Not ValidatePartworths(design, rangePartworths, form.chkFirstColumn.Checked, False) Then
                    Exit Sub
                End If

                ' Fills ratingScale and profilesString; UBound(ratingScale) is used later as the
                ' last row index, so 50 partworth rows give UBound 49 and a count of 50.
                ReadPartworths(design, rangePartworths, ratingScale, form.chkFirstColumn.Checked, False, Nothing, profilesString)


                ' Only when chkSaveChoices is set are the ranges, BaseRevenue and flags stored in
                ' the active workbook's hidden sheet, which pre-fills the next run; the id flag
                ' goes under "first col" here.
                If form.chkSaveChoices.Checked Then
                    WriteDoubleToHiddenSheet(applicationObject.ActiveWorkbook, "BaseRevenue", design.m_BaseRevenue)
                    WriteRangeToHiddenSheet(applicationObject.ActiveWorkbook, "study design", rangeDesign)
                    WriteRangeToHiddenSheet(applicationObject.ActiveWorkbook, "partworths", rangePartworths)
                    If form.chkAlphaRule.Checked Then
                        WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "analysis market shares", 1)
                    Else
                        WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "analysis market shares", 0)
                    End If
                    If form.chkNewProductProfiles.Checked Then
                        WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "new products", 1)
                    Else
                        WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "new products", 0)
                    End If
                    If form.chkRevenuePotentials.Checked Then
                        WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "revenue", 1)
                    Else
                        WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "revenue", 0)
                    End If
                    If form.chkRespondentsWeights.Checked Then
                        WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "weights", 1)
                    Else
                        WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "weights", 0)
                    End If
                    If form.chkFirstColumn.Checked Then
                        WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "first col", 1)
                    Else
                        WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "first col", 0)
                    End If
                    If form.chkInclusion.Checked Then
                        WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "inclusion", 1)
                    Else
                        WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "inclusion", 0)
                    End If
                End If

                rowIdx = 1
            Else
                If rowIdx = 1 Then
                    ' A fresh form is built on each visit because the previous one is disposed as
                    ' soon as its dialog closes.
                    frmBaseProfiles = New frmBaseEditProfiles()
                    frmBaseProfiles.setForExistingProfiles()
                    frmBaseProfiles.initComboboxArray()
                    frmBaseProfiles.setStudyDesign(design)
                    frmBaseProfiles.setContents(profiles)
                    frmBaseProfiles.setComboboxesForStudyDesign()
                    frmBaseProfiles.updateListbox()
                    frmBaseProfiles.setComboboxesForNew()
                    ' Next is offered only when a new-profiles step will follow.
                    If (form.chkNewProductProfiles.Checked) Then
                        frmBaseProfiles.setHasNext(True)
                    Else
                        frmBaseProfiles.setHasNext(False)
                    End If
                    response = frmBaseProfiles.ShowDialog
                    frmBaseProfiles.Dispose()
                    ' Yes moves to step 2, or to 4 when there are no new profiles; No goes back to
                    ' step 0; any other result leaves rowIdx unchanged, so the same dialog
                    ' reopens.
                    If response = Windows.Forms.DialogResult.Cancel Then
                        Exit Sub
                    ElseIf response = Windows.Forms.DialogResult.Yes Then
                        If form.chkNewProductProfiles.Checked Then
                            rowIdx = 2
                        Else
                            rowIdx = 4
                        End If
                    ElseIf response = Windows.Forms.DialogResult.No Then
                        rowIdx = 0
                    End If
                Else
                    ' Same pattern as step 1, except Yes finishes the wizard and No returns to the
                    ' base profiles.
                    If rowIdx = 2 Then
                        frmBaseProfiles = New frmBaseEditProfiles()
                        frmBaseProfiles.setForNewProfiles()
                        frmBaseProfiles.initComboboxArray()
                        frmBaseProfiles.setStudyDesign(design)
                        frmBaseProfiles.setContents(newProfiles)
                        frmBaseProfiles.setComboboxesForStudyDesign()
                        frmBaseProfiles.updateListbox()
                        frmBaseProfiles.setComboboxesForNew()
                        frmBaseProfiles.setHasNext(False)
                        response = frmBaseProfiles.ShowDialog
                        frmBaseProfiles.Dispose()
                        If response = Windows.Forms.DialogResult.Cancel Then
                            Exit Sub
                        ElseIf response = Windows.Forms.DialogResult.Yes Then
                            rowIdx = 4
                        ElseIf response = Windows.Forms.DialogResult.No Then
                            rowIdx = 1
                        End If
                    End If
                End If
            End If
        Loop

        ' One weight string per partworth row, all "1.0"; with UBound 49 the array holds entries 0
        ' through 49.
        If form.chkRespondentsWeights.Checked Then
            ReDim respondentsWeights(UBound(ratingScale))
            For i = 0 To UBound(respondentsWeights)
                respondentsWeights(i) = "1.0"
            Next
        End If

        ' AddWorkbook returns a workbook; every section below is written to its first sheet.
        newSheet = AddWorkbook(applicationObject, "Conjoint Analysis Template", "", HiddenSheetName)
        ' Each writer returns the range the next section is positioned from, so reordering these
        ' calls moves the later sections.
        rangeDesign = WriteStudyDesignTemplate(applicationObject, newSheet.Sheets(1), design, -1, 2, False, True)

        If form.chkInclusion.Checked Then
            rangeDesign = WriteLevelConstraints(applicationObject, newSheet.Sheets(1), design, rangeDesign)
        End If

        If (form.chkRevenuePotentials.Checked) Then
            rangeDesign = WriteRevenuePotentials(applicationObject, newSheet.Sheets(1), design, rangeDesign)
            ' BaseRevenue reaches the new workbook's hidden sheet only when revenue potentials are
            ' included.
            WriteDoubleToHiddenSheet(newSheet, "BaseRevenue", design.m_BaseRevenue)

        End If

        ' Passes UBound(ratingScale) + 1 as the row count and gets back the range that places the
        ' profile sections.
        rangePartworths = WritePartworths(applicationObject, newSheet.Sheets(1), rangeDesign, design, UBound(ratingScale) + 1, ratingScale, form.chkRespondentsWeights.Checked, respondentsWeights, dummy, form.chkFirstColumn.Checked, profilesString)

        ' Base profiles are anchored one column left of the partworths range, and new profiles are
        ' anchored on the range returned for the base profiles.
        rangeBaseProfiles = WriteProductProfiles(applicationObject, True, m_WeightsInPartworths, newSheet.Sheets(1), rangePartworths.Offset(0, -1), design, profiles, form.chkAlphaRule.Checked)
        If form.chkNewProductProfiles.Checked Then
            rangeNewProfiles = WriteProductProfiles(applicationObject, False, m_WeightsInPartworths, newSheet.Sheets(1), rangeBaseProfiles, design, newProfiles, False)
        End If


        ' These flags are written whether or not chkSaveChoices was set, to whichever workbook is
        ' active now, and the id flag uses the key "analysis first col" rather than "first col".
        If form.chkAlphaRule.Checked Then
            WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "analysis market shares", 1)
        Else
            WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "analysis market shares", 0)
        End If
        If form.chkFirstColumn.Checked Then
            WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "analysis first col", 1)
        Else
            WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "analysis first col", 0)
        End If
        If form.chkNewProductProfiles.Checked Then
            WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "new products", 1)
        Else
            WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "new products", 0)
        End If
        If form.chkRevenuePotentials.Checked Then
            WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "revenue", 1)
        Else
            WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "revenue", 0)
        End If
        If form.chkRespondentsWeights.Checked Then
            WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "weights", 1)
        Else
            WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "weights", 0)
        End If
        If form.chkInclusion.Checked Then
            WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "inclusion", 1)
        Else
            WriteNumberToHiddenSheet(applicationObject.ActiveWorkbook, "inclusion", 0)
        End If
     End Sub

End Class
