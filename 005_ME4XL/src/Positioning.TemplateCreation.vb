' Builds a new Excel workbook laid out as a data-entry template for a positioning exercise, sized
' and shaped by the counts and options the user picks in frmPositioningSetupTemplate.
' CreateTemplate shows the dialog until it gets usable counts or the user cancels. It then adds a
' workbook and records on a hidden sheet the address of each data range under the default range
' names. It calls SetDefaultSegmentationBool and SetDefaultMapType to store the chosen options,
' then draws the perceptual table, the preference table or both, plus an optional matrix per
' respondent whose cells feed formulas in the main tables. All placement rests on fixed rows: each
' table's data starts in column C below a header row, and later sections sit at offsets computed
' from the attribute and respondent counts.
Imports Microsoft.Office.Interop
Imports PlusManaged

Partial Public Class Positioning

#Region "Code for positioning excercise"

    ''' <summary>
    ''' Takes the running Excel application as a late-bound object, so member names are resolved
    ''' only at run time; the dialog gets the same object through xlApp. If the dialog is cancelled
    ''' nothing is created, otherwise the new workbook is left open in that application.
    ''' </summary>
    Sub CreateTemplate(ByRef applicationObject As Object)
        ' Number of empty rows between consecutive respondent matrices. It enters both the stride
        ' rangeStart and each matrix's last row, rangeEnd + (i + 1) * rangeStart - (1 +
        ' blankRows), so the two stay consistent if it changes.
        Dim blankRows As Integer = 1
        ' Timestamped Trace lines, each flushed at once, mark progress through the method.
        Trace.WriteLine("    CreateTemplate:  Entered " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        Dim result As Integer
        Dim brands As Integer = 0
        Dim attributes As Integer = 0
        Dim respondents As Integer = 0
        Dim templateValues As frmPositioningSetupTemplate
        Dim newWorkbook As Object
        Dim templateWorksheet, hiddenWorksheet As Object
        Dim templateWriteCursor As Object
        Dim formatRange As Object
        Dim brandIndex As Integer
        Dim attributeIndex As Integer
        Dim respondentIndex As Integer
        Dim cellIndex As Integer
        Dim rangeStart, rangeEnd As Integer
        Dim averageFormula, ttt, formulaText As String

        templateValues = New frmPositioningSetupTemplate
        templateValues.xlApp = applicationObject
        ' Stays True while the user confirms the dialog; any other result clears it so the retry
        ' below stops and the method exits.
        Dim populating As Boolean = True

getdimensions:   ' Collect information for Template, and create structures
        ' Shown again each time the user confirms unusable counts; the counts from an earlier pass
        ' are replaced only when OK is pressed.
        result = templateValues.ShowDialog
        If Not (result = DialogResult.OK) Then
            populating = False
        Else
            Trace.WriteLine("        Entering Try for #s " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()

            ' The numeric controls hold Decimal values, converted to Integer here for use as loop
            ' bounds and cell offsets.
            brands = Convert.ToInt32(templateValues.numBrands.Value)
            attributes = Convert.ToInt32(templateValues.numAttributes.Value)
            respondents = Convert.ToInt32(templateValues.numResponses.Value)
        End If
        ' Not binds before And, so this reads as (counts unusable) And populating, and a cancel
        ' never loops back. OK with 3 brands, 0 attributes and 0 respondents redisplays the
        ' dialog, while 3, 0 and 5 is accepted.
        If Not ((brands > 0) And ((attributes + respondents) > 0)) And populating Then GoTo getdimensions
        If Not populating Then Exit Sub

        '-- calculating the number of rows needed for table of individual respondent's data
        If templateValues.cbIndividualMatrices.Checked Then
            ' rangeStart is the row stride between respondent matrices and rangeEnd the title row
            ' of the first one. With 5 attributes: rangeStart = 5 + 2 + 1 = 8 (title, header, 5
            ' attribute rows, 1 blank) and rangeEnd = 14, after the perceptual table ending at row
            ' 9 and the labels at rows 12 and 13.
            If templateValues.rbMapPerceptual.Checked Then
                rangeStart = templateValues.numAttributes.Value + 2 + blankRows
                rangeEnd = templateValues.numAttributes.Value + 9
            Else
                ' Each matrix gets one more row for the preference score, and rangeEnd also clears
                ' the preference table. With 5 attributes and 4 respondents: rangeStart = 9 and
                ' rangeEnd = 23; in the both-maps layout the preference rows are 15 to 18 and the
                ' labels sit at 21 and 22. Without individual matrices both values stay 0.
                rangeStart = templateValues.numAttributes.Value + 3 + blankRows
                rangeEnd = templateValues.numAttributes.Value + templateValues.numResponses.Value + 14
            End If
        End If

        Trace.WriteLine("    About to add workbook " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        Try
            newWorkbook = applicationObject.Workbooks.Add
        Catch ex As Exception
            Trace.WriteLine("    Failed adding workbook " & Now.ToString("H:mm:ss:ffff"))
            trace.WriteLine(ex.toString())
            trace.Flush()
            newWorkbook = Nothing
        End Try
        Trace.WriteLine("    Added workbook " & Now.ToString("H:mm:ss:ffff"))
        trace.Flush()
        ' The first sheet of the new workbook becomes the template; its name is reused in every
        ' address stored on the hidden sheet.
        templateWorksheet = newWorkbook.Sheets.Item(1)
        Trace.WriteLine("    Found worksheet" & Now.ToString("H:mm:ss:ffff"))
        trace.Flush()

        templateWorksheet.Name = "Positioning Template"
        ' B2 anchors every Offset in the hidden-sheet addresses below: Offset(2, 0) is B4, the
        ' header row of the first table.
        templateWriteCursor = templateWorksheet.Range("B2")
        ' In the preference-only layout this title is later overwritten with
        ' DefaultPreferenceRange, through the C5 cursor's Offset(-3, -1).
        templateWriteCursor.Value = DefaultPerceptualRange
        With templateWriteCursor.Font
            .Size = 14
            .Italic = True
            .Bold = True
            .ColorIndex = 41
        End With

        '-- need to add the hidden worksheet for Zoom references
        hiddenWorksheet = newWorkbook.Sheets.Add()
        ' Each used row of this sheet pairs a range name in column A with an address on the
        ' template in column B: row 2 perceptual, row 3 preference, row 4 segmentation.
        hiddenWorksheet.Name = HiddenSheetName
        ' xlSheetHidden keeps the sheet out of view but still unhideable from the Excel interface.
        hiddenWorksheet.Visible = Excel.XlSheetVisibility.xlSheetHidden
        If templateValues.rbMapPerceptual.Checked Or templateValues.rbMapBoth.Checked Then
            hiddenWorksheet.Cells(2, 1).Value = DefaultPerceptualRange
            ' The doubled leading quote makes Excel treat the first apostrophe as a text prefix,
            ' so the cell keeps text such as 'Positioning Template'!$B$4:$F$9, with the quotes a
            ' sheet name containing a space needs. With 5 attributes and 4 brands the range runs
            ' from B4 to Offset(7, 4): the header row and attribute rows, the label column and the
            ' brand columns.
            hiddenWorksheet.Cells(2, 2).Value = "''" & templateWorksheet.Name & "'!" & _
                     templateWorksheet.Range( _
                                templateWriteCursor.Offset(2, 0), _
                                templateWriteCursor.Offset(2 + attributes, brands)).Address
        End If
        If templateValues.rbMapPreference.Checked Then
            hiddenWorksheet.Cells(3, 1).Value = DefaultPreferenceRange
            ' In the preference-only layout the preference table takes the same B4 start that the
            ' perceptual table would, with one row per respondent.
            hiddenWorksheet.Cells(3, 2).Value = "''" & templateWorksheet.Name & "'!" & _
                     templateWorksheet.Range( _
                                templateWriteCursor.Offset(2, 0), _
                                templateWriteCursor.Offset(2 + respondents, brands)).Address
        End If
        If templateValues.rbMapBoth.Checked Then
            hiddenWorksheet.Cells(3, 1).Value = DefaultPreferenceRange
            ' In the both-maps layout the preference header sits at row 9 + attributes, matching
            ' the cursor move of attributes + 5 rows down from C5 further on. With 5 attributes, 4
            ' respondents and 3 brands this gives $B$14:$E$18, and it replaces any row 3 entry.
            hiddenWorksheet.Cells(3, 2).Value = "''" & templateWorksheet.Name & "'!" & _
                     templateWorksheet.Range( _
                                templateWriteCursor.Offset(7 + attributes, 0), _
                                templateWriteCursor.Offset(7 + attributes + respondents, brands)).Address
        End If
        ' Stores the segmentation checkbox in the workbook; the segmentation address in row 4 is
        ' still written for the preference and both layouts whether or not the box is checked.
        SetDefaultSegmentationBool(newWorkbook, templateValues.chkSegmentationData.Checked)
        If templateValues.rbMapPreference.Checked Then
            hiddenWorksheet.Cells(4, 1).Value = DefaultSegmentationRange
            ' The segmentation column is brands + 1 from column B, the column after the last
            ' brand, spanning the header and respondent rows; it is the column headed "Segment"
            ' when segmentation is chosen.
            hiddenWorksheet.Cells(4, 2).Value = "''" & templateWorksheet.Name & "'!" & _
                     templateWorksheet.Range( _
                                templateWriteCursor.Offset(2, brands + 1), _
                                templateWriteCursor.Offset(2 + respondents, brands + 1)).Address
        End If
        If templateValues.rbMapBoth.Checked Then
            hiddenWorksheet.Cells(4, 1).Value = DefaultSegmentationRange
            hiddenWorksheet.Cells(4, 2).Value = "''" & templateWorksheet.Name & "'!" & _
                     templateWorksheet.Range( _
                                templateWriteCursor.Offset(7 + attributes, brands + 1), _
                                templateWriteCursor.Offset(7 + attributes + respondents, brands + 1)).Address
        End If
        ' The radio-button choice decides which default map type is stored; if none of the three
        ' is checked, SetDefaultMapType is not called.
        If templateValues.rbMapBoth.Checked Then SetDefaultMapType(newWorkbook, maptypeJointVector)
        If templateValues.rbMapPerceptual.Checked Then SetDefaultMapType(newWorkbook, maptypePerceptual)
        If templateValues.rbMapPreference.Checked Then SetDefaultMapType(newWorkbook, maptypeIdeal)

        Trace.WriteLine("    Modified worksheet" & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        ' write template information - column and row headers, values
        templateWorksheet.Columns("A:A").ColumnWidth = 2
        ' Column B holds all row labels; each brand column gets width 12 as its heading is
        ' written.
        templateWorksheet.Columns("B:B").ColumnWidth = 20.71

        Trace.WriteLine("    Starting to write actual template" & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        ' The perceptual table is drawn for the perceptual and both layouts.
        If templateValues.rbMapPreference.Checked = False Then

            Trace.WriteLine("       Creating Perceptual area" & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
            ' Create table for writing perceptual data
            templateWriteCursor.Offset(1, 0).Value = "Average score each brand achieves on each attribute from your sample of respondents."
            templateWriteCursor.Offset(1, 0).Font.Bold = True
            templateWriteCursor.Offset(1, 0).Font.ColorIndex = 48
            templateWriteCursor.Offset(2, 0).Value = "Attributes / Brands"
            templateWriteCursor.Offset(2, 0).Font.Bold = True
            ' C5 is the first data cell: headings are reached with Offset(-1, n) on row 4, and row
            ' labels with Offset(n, -1) in column B.
            templateWriteCursor = templateWorksheet.Range("C5")
            Trace.WriteLine("       formatting column headings" & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()

            '-- format the header cells
            formatRange = templateWorksheet.Range(templateWriteCursor.Offset(-1, -1), _
                                                  templateWriteCursor.Offset(-1, brands - 1))
            ' Header band from the corner cell B4 to the last brand column.
            With formatRange
                .Interior.ColorIndex = 15
                .Interior.Pattern = Excel.XlPattern.xlPatternSolid
                .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
                .VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                .HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                .WrapText = True

            End With
            ' Vertical dividers go only between brand headings, leaving the corner cell out.
            formatRange = templateWorksheet.Range(templateWriteCursor.Offset(-1, 0), _
                                                  templateWriteCursor.Offset(-1, brands - 1))
            With formatRange
                .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
                With .Borders(Excel.XlBordersIndex.xlInsideVertical)
                    .LineStyle = Excel.XlLineStyle.xlContinuous
                    .Weight = Excel.XlBorderWeight.xlThin
                    .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
                End With
            End With

            Trace.WriteLine("       formatting row headings" & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
            '-- format the attribute cells
            formatRange = templateWorksheet.Range(templateWriteCursor.Offset(-1, -1), _
                                                  templateWriteCursor.Offset(attributes - 1, -1))
            ' Label column from the header row down to the last attribute row.
            With formatRange
                .Interior.ColorIndex = 15
                .Interior.Pattern = Excel.XlPattern.xlPatternSolid
                .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
                With .Borders(Excel.XlBordersIndex.xlInsideHorizontal)
                    .LineStyle = Excel.XlLineStyle.xlContinuous
                    .Weight = Excel.XlBorderWeight.xlThin
                    .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
                End With
            End With
            Trace.WriteLine("       adding brand/attribute text " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()

            '-- write brand and attribute labels
            For brandIndex = 0 To brands - 1
                templateWorksheet.Columns(3 + brandIndex).ColumnWidth = 12
                templateWriteCursor.Offset(-1, brandIndex).Value = "Enter brand " & brandIndex + 1 & " here"
                ' Locked = False leaves the heading editable once the sheet is protected; Locked
                ' has no effect on an unprotected sheet.
                templateWriteCursor.Offset(-1, brandIndex).Locked = False
                templateWriteCursor.Offset(-1, brandIndex).WrapText = True
            Next
            For attributeIndex = 0 To attributes - 1
                templateWriteCursor.Offset(attributeIndex, -1).Value = "Enter attribute " & attributeIndex + 1 & " here"
                templateWriteCursor.Offset(attributeIndex, -1).Locked = False
            Next

            ' save interior of the table of brand ratings
            formatRange = templateWorksheet.Range(templateWriteCursor, _
                                                  templateWriteCursor.Offset(attributes - 1, brands - 1))
            '-- give the values cells black horizontal and vertical delimiters
            With formatRange
                .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
                With .Borders(Excel.XlBordersIndex.xlInsideVertical)
                    .LineStyle = Excel.XlLineStyle.xlContinuous
                    .Weight = Excel.XlBorderWeight.xlThin
                    .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
                End With
            End With
            ' Horizontal grid lines for the same data interior, so every score cell gets its own
            ' box.
            With formatRange.Borders(Excel.XlBordersIndex.xlInsideHorizontal)
                .LineStyle = Excel.XlLineStyle.xlContinuous
                .Weight = Excel.XlBorderWeight.xlThin
                .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
            End With
            ' --- dashed border around the whole perceptual table
            formatRange = templateWorksheet.Range(templateWriteCursor.Offset(-1, -1), _
                templateWriteCursor.Offset(attributes - 1, brands - 1))
            ' The dashed border encloses headings and data together. After it the cursor moves
            ' attributes + 5 rows down from C5 to row 10 + attributes, which puts the preference
            ' title at row 7 + attributes, two blank rows below the table's last row 4 +
            ' attributes.
            formatRange.BorderAround(Excel.XlLineStyle.xlDash, Excel.XlBorderWeight.xlMedium)
            '-- move below the perceptual table
            templateWriteCursor = templateWorksheet.Range(templateWriteCursor.Offset(attributes + 5, 0), _
                                                          templateWriteCursor.Offset(attributes + 5, 0))
        Else
            ' With no perceptual table, preference data also starts at C5, so its title written
            ' three rows up lands on B2.
            templateWriteCursor = templateWorksheet.Range("C5")
        End If

        ' The preference table is drawn for the preference and both layouts, placed entirely by
        ' offsets from the cursor.
        If Not templateValues.rbMapPerceptual.Checked Then
            '-- write labels for Preference matrix
            templateWriteCursor.Offset(-3, -1).Value = DefaultPreferenceRange
            With templateWriteCursor.Offset(-3, -1).Font
                .Size = 14
                .Italic = True
                .Bold = True
                .ColorIndex = 41
            End With
            templateWriteCursor.Offset(-2, -1).Value = "Preference score data obtained for each brand from each respondent."
            templateWriteCursor.Offset(-2, -1).Font.Bold = True
            templateWriteCursor.Offset(-2, -1).Font.ColorIndex = 48
            templateWriteCursor.Offset(-1, -1).Value = "Respondents / Brands"
            templateWriteCursor.Offset(-1, -1).Font.Bold = True
            '-- format the header cells
            If templateValues.chkSegmentationData.Checked Then
                ' With segmentation, the header band extends one column past the brands to cover
                ' the Segment heading.
                formatRange = templateWorksheet.Range( _
                    templateWriteCursor.Offset(-1, -1), _
                    templateWriteCursor.Offset(-1, brands))
            Else
                formatRange = templateWorksheet.Range( _
                    templateWriteCursor.Offset(-1, -1), _
                    templateWriteCursor.Offset(-1, brands - 1))
            End If
            With formatRange
                .Interior.ColorIndex = 15
                .Interior.Pattern = Excel.XlPattern.xlPatternSolid
                .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
                .VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                .HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                .WrapText = True
            End With
            If templateValues.chkSegmentationData.Checked Then
                formatRange = templateWorksheet.Range( _
                    templateWriteCursor.Offset(-1, 0), _
                    templateWriteCursor.Offset(-1, brands))
            Else
                formatRange = templateWorksheet.Range( _
                    templateWriteCursor.Offset(-1, 0), _
                    templateWriteCursor.Offset(-1, brands - 1))
            End If
            With formatRange
                .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
                With .Borders(Excel.XlBordersIndex.xlInsideVertical)
                    .LineStyle = Excel.XlLineStyle.xlContinuous
                    .Weight = Excel.XlBorderWeight.xlThin
                    .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
                End With
            End With

            '-- format the respondent cells
            formatRange = templateWorksheet.Range( _
                templateWriteCursor.Offset(-1, -1), _
                templateWriteCursor.Offset(respondents - 1, -1))
            With formatRange
                .Interior.ColorIndex = 15
                .Interior.Pattern = Excel.XlPattern.xlPatternSolid
                .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
                With .Borders(Excel.XlBordersIndex.xlInsideHorizontal)
                    .LineStyle = Excel.XlLineStyle.xlContinuous
                    .Weight = Excel.XlBorderWeight.xlThin
                    .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
                End With
            End With

            If templateValues.rbMapBoth.Checked Then
                '-- brand headings refer to the brands entered for the perceptual data
                For brandIndex = 0 To brands - 1
                    templateWorksheet.Columns(3 + brandIndex).ColumnWidth = 12
                    ' In the both layout brand names are not typed again: each R1C1-style formula
                    ' refers to row 4, column 3 + index, the perceptual heading, so a name entered
                    ' there appears here. These cells are not unlocked.
                    templateWriteCursor.Offset(-1, brandIndex).Formula = "=R4C" & brandIndex + 3
                    templateWriteCursor.Offset(-1, brandIndex).WrapText = True
                Next
            Else
                For brandIndex = 0 To brands - 1
                    templateWorksheet.Columns(3 + brandIndex).ColumnWidth = 12
                    templateWriteCursor.Offset(-1, brandIndex).Value = "Enter brand " & brandIndex + 1 & " here"
                    templateWriteCursor.Offset(-1, brandIndex).Locked = False
                    templateWriteCursor.Offset(-1, brandIndex).WrapText = True
                Next
            End If
            If templateValues.chkSegmentationData.Checked Then
                ' The Segment heading takes the column right after the last brand.
                templateWriteCursor.offset(-1, brands).Value = "Segment"
            End If

            ' save interior of the table of preference scores
            If templateValues.chkSegmentationData.Checked Then
                ' With segmentation the data grid includes the Segment column.
                formatRange = templateWorksheet.Range(templateWriteCursor, templateWriteCursor.Offset(respondents - 1, brands))
            Else
                formatRange = templateWorksheet.Range(templateWriteCursor, templateWriteCursor.Offset(respondents - 1, brands - 1))
            End If

            '-- give the values cells black horizontal and vertical delimiters
            With formatRange
                .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
                With .Borders(Excel.XlBordersIndex.xlInsideVertical)
                    .LineStyle = Excel.XlLineStyle.xlContinuous
                    .Weight = Excel.XlBorderWeight.xlThin
                    .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
                End With
                With .Borders(Excel.XlBordersIndex.xlInsideHorizontal)
                    .LineStyle = Excel.XlLineStyle.xlContinuous
                    .Weight = Excel.XlBorderWeight.xlThin
                    .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
                End With
            End With

            templateWorksheet.Columns("B").VerticalAlignment = Excel.XlVAlign.xlVAlignCenter

            ' --- dashed border around the whole preference table
            formatRange = templateWorksheet.Range(templateWriteCursor.Offset(-1, -1), _
                templateWriteCursor.Offset(respondents - 1, brands - 1))
            ' The dashed border first encloses the brand columns only; with segmentation a second
            ' dashed border also takes in the Segment column.
            formatRange.BorderAround(Excel.XlLineStyle.xlDash, Excel.XlBorderWeight.xlMedium)
            If templateValues.chkSegmentationData.Checked Then
                formatRange = templateWorksheet.Range(templateWriteCursor.Offset(-1, -1), _
                    templateWriteCursor.Offset(respondents - 1, brands))
                formatRange.BorderAround(Excel.XlLineStyle.xlDash, Excel.XlBorderWeight.xlMedium)
            End If
        End If

        'If we are creating the Individual respondent matrices, create the framework for those
        If templateValues.cbIndividualMatrices.Checked Then
            If templateValues.rbMapPerceptual.Checked Then
                templateWriteCursor = templateWorksheet.Range(templateWriteCursor.Offset(respondents + 4, 0), _
                                                                templateWriteCursor.Offset(respondents + 4, 0))
            Else
                templateWriteCursor = templateWorksheet.Range(templateWriteCursor.Offset(respondents + 5, 0), _
                                                                templateWriteCursor.Offset(respondents + 5, 0))
            End If

            ' write the labels for the table of individual respondent's data
            templateWorksheet.Cells(rangeEnd - 2, 2).Value = "Individual Respondents' Data"
            ' These two labels sit two rows and one row above the first respondent's title row.
            templateWorksheet.Cells(rangeEnd - 1, 2).Value = "Record attribute scores for each brand in the matrices below, using one matrix per respondent."

            ' format labels
            With templateWorksheet.Cells(rangeEnd - 2, 2).Font
                .Size = 14
                .Italic = True
                .Bold = True
                .ColorIndex = 41
            End With
            With templateWorksheet.Cells(rangeEnd - 1, 2).Font
                .Bold = True
                .ColorIndex = 48
            End With

            'step through each respondent
            For respondentIndex = 0 To respondents - 1
                ' write the label for each respondent
                templateWorksheet.Cells(rangeEnd + (respondentIndex * rangeStart), 2).Value = "Respondent " & respondentIndex + 1
                ' Respondent i's block starts at row rangeEnd + i * rangeStart: title row, header
                ' row, one row per attribute and, outside the perceptual-only layout, one
                ' preference row. With rangeEnd 14 and rangeStart 8, the second respondent (i = 1)
                ' starts at row 22.
                templateWorksheet.Cells(rangeEnd + (respondentIndex * rangeStart) + 1, 2).Value = "Attributes / Brands"
                ' The title is unlocked so a respondent's name can replace the default label.
                templateWorksheet.Cells(rangeEnd + (respondentIndex * rangeStart), 2).Locked = False
                ' format the labels
                templateWorksheet.Cells(rangeEnd + (respondentIndex * rangeStart), 2).Font.Bold = True
                templateWorksheet.Cells(rangeEnd + (respondentIndex * rangeStart), 3).Font.Bold = True
                templateWorksheet.Cells(rangeEnd + (respondentIndex * rangeStart) + 1, 2).Font.Bold = True
                ' the preference table refers to the respondent's label
                If Not (templateValues.rbMapPerceptual.Checked) Then
                    ttt = "R" & rangeEnd + (respondentIndex * rangeStart) & "C2"
                    ' rangeEnd - respondents - 4 equals attributes + 10 outside the
                    ' perceptual-only layout, the first respondent row of the preference table in
                    ' the both layout. With 5 attributes and 4 respondents, 23 - 4 - 4 = 15, so
                    ' that row's label shows the name typed in the matrix title.
                    templateWorksheet.Cells(rangeEnd - respondents - 4 + respondentIndex, 2).Formula = "=" & ttt
                End If
                For cellIndex = 0 To brands - 1
                    ' Each matrix's brand headings follow the row 4 headings of the main table.
                    templateWorksheet.Cells(rangeEnd + 1 + (respondentIndex * rangeStart), 3 + cellIndex).Formula = "=R4C" & 3 + cellIndex
                    templateWorksheet.Cells(rangeEnd + 1 + (respondentIndex * rangeStart), 3 + cellIndex).VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    templateWorksheet.Cells(rangeEnd + 1 + (respondentIndex * rangeStart), 3 + cellIndex).HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    templateWorksheet.Cells(rangeEnd + 1 + (respondentIndex * rangeStart), 3 + cellIndex).WrapText = True
                    If Not templateValues.rbMapPerceptual.Checked Then
                        ' The block's last row, title + rangeStart - 2, is the preference score
                        ' row, title + attributes + 2. With rangeEnd 23, rangeStart 9 and i = 0
                        ' this is row 30 = 23 + 2 + 5.
                        ttt = "R" & rangeEnd + ((respondentIndex + 1) * rangeStart) - (1 + blankRows) & _
                                     "C" & 3 + cellIndex

                        ' The IF returns an empty string when the matrix cell is blank; a direct
                        ' reference to an empty cell would show 0 in the preference table.
                        formulaText = "=IF(" & ttt & " <> """", " & ttt & ", """")"

                        ' Row attributes + 10 + i is the same preference-table row whose label was
                        ' linked above, and the brand column matches.
                        templateWorksheet.Cells(attributes + 10 + respondentIndex, 3 + cellIndex).Formula = formulaText
                    End If

                Next
                For attributeIndex = 0 To attributes - 1
                    ' Attribute labels in every matrix follow the labels entered in column B of
                    ' the main table from row 5.
                    templateWorksheet.Cells(rangeEnd + (respondentIndex * rangeStart) + 2 + attributeIndex, 2).Formula = "=R" & 5 + attributeIndex & "C2"
                    ' Only the first matrix is filled with zeros, so each AVERAGE below has at
                    ' least one numeric argument; AVERAGE ignores empty cells, so other
                    ' respondents count only once their cells hold numbers.
                    If (respondentIndex = 0) Then
                        For brandIndex = 0 To brands - 1
                            templateWorksheet.Cells(rangeEnd + (respondentIndex * rangeStart) + 2 + attributeIndex, 3 + brandIndex).Value = 0
                        Next
                    End If
                Next
                ' add the preference sub-header if needed
                If templateValues.rbMapBoth.Checked Then
                    ' Only the both layout labels the preference row; in the preference-only
                    ' layout that row has no label.
                    templateWorksheet.Cells(rangeEnd + (respondentIndex * rangeStart) + 2 + attributes, 2).Value = "Preference Score"
                End If
                ' unlock the score cells
                formatRange = templateWorksheet.Range(templateWorksheet.Cells(rangeEnd + (respondentIndex * rangeStart) + 2, 3), _
                                                      templateWorksheet.Cells(rangeEnd + (respondentIndex * rangeStart) + 2 + attributes, 3 + brands))
                ' Unlocks the attribute rows and the row after them, from column C through one
                ' column past the last brand.
                formatRange.Locked = False
                ' format the subtable row headings
                formatRange = templateWorksheet.Range(templateWorksheet.Cells(rangeEnd + (respondentIndex * rangeStart), 2), _
                                                      templateWorksheet.Cells(rangeEnd + ((respondentIndex + 1) * rangeStart) - (1 + blankRows), 2))
                With formatRange
                    .Interior.ColorIndex = 15
                    .Interior.Pattern = Excel.XlPattern.xlPatternSolid
                    .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
                End With
                ' format the subtable column headings
                formatRange = templateWorksheet.Range(templateWorksheet.Cells(rangeEnd + (respondentIndex * rangeStart), 2), _
                                                      templateWorksheet.Cells(rangeEnd + 1 + (respondentIndex * rangeStart), 2 + brands))
                With formatRange
                    .Interior.ColorIndex = 15
                    .Interior.Pattern = Excel.XlPattern.xlPatternSolid
                    .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
                End With
                'add box around rating data subtable
                formatRange = templateWorksheet.Range(templateWorksheet.Cells(rangeEnd + 1 + (respondentIndex * rangeStart), 2), _
                                                      templateWorksheet.Cells(rangeEnd + ((respondentIndex + 1) * rangeStart) - (1 + blankRows), 2 + brands))
                With formatRange
                    .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
                    With .Borders(Excel.XlBordersIndex.xlInsideHorizontal)
                        .LineStyle = Excel.XlLineStyle.xlContinuous
                        .Weight = Excel.XlBorderWeight.xlThin
                        .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
                    End With
                    With .Borders(Excel.XlBordersIndex.xlInsideVertical)
                        .LineStyle = Excel.XlLineStyle.xlContinuous
                        .Weight = Excel.XlBorderWeight.xlThin
                        .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
                    End With
                End With
                ' highlight the respondent's title row
                formatRange = templateWorksheet.Range(templateWorksheet.Cells(rangeEnd + (respondentIndex * rangeStart), 2), _
                                                      templateWorksheet.Cells(rangeEnd + (respondentIndex * rangeStart), 2 + brands))
                ' The title row gets fill colour 37, and its inside vertical borders are removed
                ' so it reads as one band.
                formatRange.Interior.ColorIndex = 37
                formatRange.Borders(Excel.XlBordersIndex.xlInsideVertical).ColorIndex = Excel.XlColorIndex.xlColorIndexNone
            Next

            '-- the main table holds the average over all respondents
            For attributeIndex = 0 To attributes - 1
                For brandIndex = 0 To brands - 1
                    ' One formula per main-table cell, listing the same cell from every matrix.
                    ' With 5 attributes and 2 respondents in the perceptual layout, the first
                    ' attribute and brand give =AVERAGE(R16C3,R24C3).
                    averageFormula = "=AVERAGE("
                    For respondentIndex = 0 To respondents - 1
                        ' A comma goes before every reference except the first.
                        If respondentIndex <> 0 Then averageFormula &= ","
                        averageFormula = averageFormula & "R" & rangeEnd + (respondentIndex * rangeStart) + 2 + attributeIndex & "C" & 3 + brandIndex
                    Next
                    averageFormula &= ")"
                    ' Row 5 + attribute and column 3 + brand address the data cells of the table
                    ' starting at C5, which now compute their values rather than take typed ones.
                    templateWorksheet.Cells(5 + attributeIndex, 3 + brandIndex).Formula = averageFormula
                Next
            Next
        Else
            ' Without individual matrices the preference rows get static labels instead of links
            ' to matrix titles.
            If Not templateValues.rbMapPerceptual.Checked Then
                ' write a label for each respondent
                For respondentIndex = 0 To respondents - 1
                    ' The cursor is at the first preference data cell, so Offset(i, -1) is the
                    ' column B label of respondent row i.
                    templateWriteCursor.Offset(respondentIndex, -1).Value = "Respondent " + CStr(respondentIndex + 1)
                Next

            End If
        End If

    End Sub ' Sub CreateTemplate(ByRef applicationObject)

#End Region

End Class
