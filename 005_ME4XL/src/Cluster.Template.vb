' Builds a new Excel workbook laid out as an input template for cluster analysis, after asking the
' user for the number of observations, segmentation variables and optional discrimination
' variables. CreateTemplate works through run-time calls on the Excel application object passed
' in. It creates the workbook and lays out a segmentation sheet, plus a discrimination sheet only
' when discriminators are requested. It then writes the address of each input block to a hidden
' sheet. Layout is anchored at B2 for the title, row 4 for headings, column B for ids and C5 for
' the first data cell, so the stored addresses and the formatted blocks cover the same cells.
Imports System.io
Imports Microsoft.Office.Interop
Imports excel = Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices.Marshal
Imports System.Reflection.Missing
Imports System.Windows.Forms

Partial Public Class Cluster

    ''' <summary>
    ''' Returns without touching Excel if the dialog is cancelled; otherwise leaves a new workbook
    ''' with its segmentation sheet active. applicationObject must be an Excel Application, since
    ''' Workbooks.Add and every sheet call are resolved on it at run time.
    ''' </summary>
    Public Sub CreateTemplate(ByRef applicationObject As Object)

        Dim formTemplate As New frmClustTemplate
        Dim resultsFormTemplate As Integer, subjectsCount As Integer = 0, descriptorsCount As Integer = 0, discriminatorsCount As Integer = 0, iCount As Integer
        Dim mySheetSegmentation As Object, mySheetDiscrimination As Object = Nothing
        Dim mySegmentRange As Object, myDiscriminationRange As Object = Nothing
        Dim myRange As Object
        Dim keepAsking As Boolean
        Dim newWorkbookObject As Object

        formTemplate.xlApp = applicationObject

        keepAsking = True
        ' The dialog is shown again whenever OK is pressed with zero subjects or zero descriptors;
        ' discriminators may stay at zero. Only a result other than OK ends the loop without valid
        ' counts.
        Do
            resultsFormTemplate = formTemplate.ShowDialog()
            If resultsFormTemplate <> System.Windows.Forms.DialogResult.OK Then
                keepAsking = False
            Else
                ' The counts are read only on OK, so they keep their last values, or zero, while
                ' the loop runs.
                subjectsCount = Convert.ToInt32(formTemplate.numSubjects.Value)
                descriptorsCount = Convert.ToInt32(formTemplate.numDescriptors.Value)
                discriminatorsCount = Convert.ToInt32(formTemplate.numDiscriminators.Value)
            End If
        Loop While (Not ((subjectsCount > 0) And (descriptorsCount > 0)) And keepAsking)

        ' keepAsking is False only after a non-OK result, and the loop then stops at once, so
        ' cancelling aborts even if valid counts were read on an earlier pass.
        If Not keepAsking Then
            Trace.WriteLine(" Cluster Template generation cancelled")
            Trace.Flush()
            Exit Sub
        End If
        ' if user pressed OK, the result will be 1.

        Trace.WriteLine("     Cluster Template:  Adding workbook")
        Trace.Flush()
        newWorkbookObject = applicationObject.Workbooks.Add()

        Trace.WriteLine("     Cluster Template:  Getting segmentation sheet")
        Trace.Flush()
        ' A new workbook can hold fewer sheets than asked for here, depending on Excel's setting
        ' for sheets in a new workbook; Item then throws and a fresh sheet is added instead.
        Try
            mySheetSegmentation = newWorkbookObject.Sheets.Item(1)
        Catch ex As Exception
            mySheetSegmentation = newWorkbookObject.Sheets.Add()
        End Try

        ' With no discriminators, mySheetDiscrimination and myDiscriminationRange stay Nothing, so
        ' every later use of them sits behind a discriminator count test.
        If discriminatorsCount > 0 Then
            Trace.WriteLine("     Cluster Template:  Getting discrimination sheet")
            Trace.Flush()
            Try
                mySheetDiscrimination = newWorkbookObject.Sheets.Item(2)
            Catch ex As Exception
                mySheetDiscrimination = newWorkbookObject.Sheets.Add()
            End Try
        End If

        Trace.WriteLine("     Cluster Template:  naming sheets")
        Trace.Flush()
        ' Sheet names reuse the range names that also serve as keys in column A of the hidden
        ' sheet.
        mySheetSegmentation.Name = DefaultSegmentationRange
        If discriminatorsCount > 0 Then mySheetDiscrimination.Name = DefaultDiscriminationRange

        ' adjusting column widths
        Trace.WriteLine("     Cluster Template:  Adjusting column widths")
        Trace.Flush()
        ' Column A is a narrow margin; column B holds the ids and the headings written below.
        mySheetSegmentation.Columns("A:A").ColumnWidth = 2
        mySheetSegmentation.Columns("B:B").ColumnWidth = 20.71
        If discriminatorsCount > 0 Then
            mySheetDiscrimination.Columns("A:A").ColumnWidth = 2
            mySheetDiscrimination.Columns("B:B").ColumnWidth = 20.71
        End If

        ' naming ranges, as a debugging aid.
        Trace.WriteLine("     Cluster Template:  Naming ranges")
        Trace.Flush()
        ' B2 holds the title; every later position is an offset from this cell or from C5.
        mySegmentRange = mySheetSegmentation.Range("B2")
        mySegmentRange.Value = DefaultSegmentationRange
        With mySegmentRange.Font
            .Size = 14
            .Italic = True
            .Bold = True
            .ColorIndex = colorTemplateTitle
        End With

        If discriminatorsCount > 0 Then
            myDiscriminationRange = mySheetDiscrimination.Range("B2")
            myDiscriminationRange.Value = DefaultDiscriminationRange
            With myDiscriminationRange.Font
                .Size = 14
                .Italic = True
                .Bold = True
                .ColorIndex = colorTemplateTitle
            End With
        End If
        ' changing the labels.
        Trace.WriteLine("     Cluster Template:  Saving ranges")
        Trace.Flush()

        ' The hidden sheet acts as a key/value table: column A holds a key and column B its value,
        ' in rows 2 to 4.
        Dim mySheetHidden As Object = newWorkbookObject.Sheets.Add()

        mySheetHidden.Name = HiddenSheetName
        mySheetHidden.Visible = excel.XlSheetVisibility.xlSheetHidden

        ' here, by assigning a hidden sheet, I ensure that the hidden sheet is completely empty

        mySheetHidden.Cells(2, 1).Value = DefaultSegmentationRange
        ' The block spans the heading row 4 and column B, down subjects rows and across
        ' descriptors columns: with 3 subjects and 2 descriptors, B2 offset by (2, 0) is B4 and by
        ' (5, 2) is D7, giving $B$4:$D$7. The first apostrophe is Excel's text prefix, so the cell
        ' keeps the text 'SheetName'!$B$4:$D$7 rather than evaluating it.
        mySheetHidden.Cells(2, 2).Value = "''" & mySheetSegmentation.Name & "'!" & mySheetSegmentation.Range(mySegmentRange.Offset(2, 0), mySegmentRange.Offset(2 + formTemplate.numSubjects.Value, formTemplate.numDescriptors.Value)).Address

        If formTemplate.numDiscriminators.Value > 0 Then
            mySheetHidden.Cells(3, 1).Value = DefaultDiscriminationRange
            ' Same shape with discriminatorsCount columns and the same number of rows, since the
            ' discrimination ids are linked row for row to the segmentation ids below.
            mySheetHidden.Cells(3, 2).Value = "''" & mySheetDiscrimination.Name & "'!" & mySheetDiscrimination.Range(myDiscriminationRange.Offset(2, 0), myDiscriminationRange.Offset(2 + formTemplate.numSubjects.Value, discriminatorsCount)).Address

            ' Both stored ranges include the id column B.
            mySheetHidden.Cells(4, 1).Value = RowLabelsColumn
            mySheetHidden.Cells(4, 2).Value = 1
        End If

        Trace.WriteLine("    Modified worksheet" & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        ' B3 gets the instructions and B4 the corner heading shared by the id column and the
        ' variable headings.
        mySegmentRange.Offset(1, 0).Value = "Enter observations id (e.g., respondent's name) and segmentation variables."
        mySegmentRange.Offset(1, 0).Font.Bold = True
        mySegmentRange.Offset(1, 0).Font.ColorIndex = color50percentGrey
        mySegmentRange.Offset(2, 0).Value = "Observations / Segmentation Variables"
        mySegmentRange.Offset(2, 0).Font.Bold = True

        ' From here the anchor is C5, the first data cell; offsets of -1 reach the heading row 4
        ' and the id column B. With 3 descriptors, Offset(-1, 2) is E4.
        mySegmentRange = mySheetSegmentation.Range("C5")

        If discriminatorsCount > 0 Then
            myDiscriminationRange.Offset(1, 0).Value = "Enter observations id (e.g., respondent's name) and discriminant variables."
            myDiscriminationRange.Offset(1, 0).Font.Bold = True
            myDiscriminationRange.Offset(1, 0).Font.ColorIndex = color50percentGrey
            myDiscriminationRange.Offset(2, 0).Value = "Observations / Discrimination Variables"
            myDiscriminationRange.Offset(2, 0).Font.Bold = True
            myDiscriminationRange = mySheetDiscrimination.Range("C5")
        End If

        Trace.WriteLine("     Cluster Template:  Formatting segmentation column headings")
        Trace.Flush()

        ' formatting column titles
        ' in the segmentation range.

        myRange = mySheetSegmentation.Range(mySegmentRange.Offset(-1, -1), mySegmentRange.Offset(-1, descriptorsCount - 1))
        ' The heading band runs from B4 to the last variable column, e.g. B4:E4 for 3 descriptors,
        ' and is shaded, outlined and centred.
        With myRange
            .Interior.ColorIndex = 15
            .Interior.Pattern = excel.XlPattern.xlPatternSolid
            .BorderAround(excel.XlLineStyle.xlContinuous, excel.XlBorderWeight.xlThin)
            .VerticalAlignment = excel.XlVAlign.xlVAlignCenter
            .HorizontalAlignment = excel.XlHAlign.xlHAlignCenter
            .WrapText = True
        End With

        ' add borders to the column headings. 
        ' This is done in a separate range, in order to avoid getting borders inside and outside the
        ' heading bouding box.

        If descriptorsCount > 1 Then
            ' Starting at C4 puts the vertical dividers only between the variable headings, not
            ' between the corner cell and the first heading.
            myRange = mySheetSegmentation.Range(mySegmentRange.Offset(-1, 0), mySegmentRange.Offset(-1, descriptorsCount - 1))
            With myRange
                .BorderAround(excel.XlLineStyle.xlContinuous, excel.XlBorderWeight.xlThin)
                With .Borders(excel.XlBordersIndex.xlInsideVertical)
                    .LineStyle = excel.XlLineStyle.xlContinuous
                    .Weight = excel.XlBorderWeight.xlThin
                    .ColorIndex = excel.XlColorIndex.xlColorIndexAutomatic
                End With
            End With
        End If

        Trace.WriteLine("     Cluster Template:  Formatting segmentation row headings")
        Trace.Flush()

        ' formatting row labels as titles
        myRange = mySheetSegmentation.Range(mySegmentRange.Offset(-1, -1), mySegmentRange.Offset(subjectsCount - 1, -1))
        ' The range runs from B4 to row 4 + subjectsCount, e.g. B4:B7 for 3 subjects, so the
        ' corner cell and each id cell are shaded and split by horizontal lines.
        With myRange
            .Interior.ColorIndex = 15
            .Interior.Pattern = excel.XlPattern.xlPatternSolid
            .BorderAround(excel.XlLineStyle.xlContinuous, excel.XlBorderWeight.xlThin)
            With .Borders(excel.XlBordersIndex.xlInsideHorizontal)
                .LineStyle = excel.XlLineStyle.xlContinuous
                .Weight = excel.XlBorderWeight.xlThin
                .ColorIndex = excel.XlColorIndex.xlColorIndexAutomatic
            End With

        End With

        Trace.WriteLine("     Cluster Template:  Adding segmentation labels")
        Trace.Flush()

        ' adding variable labels
        For iCount = 0 To descriptorsCount - 1
            ' Column 3 + iCount is the same column as Offset(-1, iCount) from C5, so each variable
            ' column gets width 12.
            mySheetSegmentation.Columns(3 + iCount).ColumnWidth = 12
            mySegmentRange.Offset(-1, iCount).Value = "Enter seg. variable " & iCount + 1 & " here"
            mySegmentRange.Offset(-1, iCount).WrapText = True
        Next

        ' adding row labels
        For iCount = 0 To subjectsCount - 1
            ' Ids run from B5 downward, one per subject.
            mySegmentRange.Offset(iCount, -1).Value = "Enter id " & iCount + 1 & " here"
        Next

        ' The grid covers only the data cells, from C5 to the last subject row and the last
        ' variable column.
        myRange = mySheetSegmentation.Range(mySegmentRange, mySegmentRange.Offset(subjectsCount - 1, descriptorsCount - 1))

        ' changing color and adding borders for these ranges.
        With myRange
            .BorderAround(excel.XlLineStyle.xlContinuous, excel.XlBorderWeight.xlThin)
            With .Borders(excel.XlBordersIndex.xlInsideVertical)
                .LineStyle = excel.XlLineStyle.xlContinuous
                .Weight = excel.XlBorderWeight.xlThin
                .ColorIndex = excel.XlColorIndex.xlColorIndexAutomatic
            End With
            With .Borders(excel.XlBordersIndex.xlInsideHorizontal)
                .LineStyle = excel.XlLineStyle.xlContinuous
                .Weight = excel.XlBorderWeight.xlThin
                .ColorIndex = excel.XlColorIndex.xlColorIndexAutomatic
            End With

        End With

        ' put borders around the whole area.
        myRange = mySheetSegmentation.Range(mySegmentRange.Offset(-1, -1), mySegmentRange.Offset(subjectsCount - 1, descriptorsCount - 1))
        ' Drawn last, so the dashed medium outline replaces the thin outer edges drawn earlier
        ' around the headings and row labels.
        myRange.BorderAround(excel.XlLineStyle.xlDash, excel.XlBorderWeight.xlMedium)

        Trace.WriteLine("     Cluster Template:  Segmentation Finished")
        Trace.Flush()

        ' Same layout as the segmentation sheet, anchored at C5 of the discrimination sheet, with
        ' discriminatorsCount columns.
        If formTemplate.numDiscriminators.Value > 0 Then
            Dim myDiscrimColumn As Object
            myDiscrimColumn = myDiscriminationRange.Column

            Trace.WriteLine("     Cluster Template:  Formatting discrimination column headings")
            Trace.Flush()
            ' formatting column titles for the Discrimination range.
            myRange = mySheetDiscrimination.Range(myDiscriminationRange.Offset(-1, -1), myDiscriminationRange.Offset(-1, discriminatorsCount - 1))
            With myRange
                .Interior.ColorIndex = 15
                .Interior.Pattern = excel.XlPattern.xlPatternSolid
                .BorderAround(excel.XlLineStyle.xlContinuous, excel.XlBorderWeight.xlThin)
                .WrapText = True
                .HorizontalAlignment = excel.XlHAlign.xlHAlignCenter
                .VerticalAlignment = excel.XlVAlign.xlVAlignCenter
            End With

            ' formatting row labels as titles for Discrimination.

            myRange = mySheetDiscrimination.Range(myDiscriminationRange.Offset(-1, -1), myDiscriminationRange.Offset(subjectsCount - 1, -1))
            With myRange
                .Interior.ColorIndex = 15
                .Interior.Pattern = excel.XlPattern.xlPatternSolid
                .BorderAround(excel.XlLineStyle.xlContinuous, excel.XlBorderWeight.xlThin)
            End With

            ' adding borders to the column headings. 
            ' This is done in a separate range, in order to avoid getting borders inside and outside the
            ' heading bouding box.

            myRange = mySheetDiscrimination.Range(myDiscriminationRange.Offset(-1, 0), myDiscriminationRange.Offset(-1, discriminatorsCount - 1))
            ' The outline is drawn even for a single discriminator column; only the inner dividers
            ' need two or more columns.
            With myRange
                .BorderAround(excel.XlLineStyle.xlContinuous, excel.XlBorderWeight.xlThin)
                If discriminatorsCount > 1 Then
                    With .Borders(excel.XlBordersIndex.xlInsideVertical)
                        .LineStyle = excel.XlLineStyle.xlContinuous
                        .Weight = excel.XlBorderWeight.xlThin
                        .ColorIndex = excel.XlColorIndex.xlColorIndexAutomatic
                    End With
                End If
            End With

            ' adding discriminator labels

            For iCount = 0 To discriminatorsCount - 1
                mySheetDiscrimination.Columns(3 + iCount).ColumnWidth = 12
                myDiscriminationRange.Offset(-1, iCount).Value = "Enter dis. variable " & iCount + 1 & " here"
                myDiscriminationRange.Offset(-1, iCount).WrapText = True
            Next

            ' adding formulas to labels in column 2.
            For iCount = 0 To subjectsCount - 1
                ' Each id cell is a formula pointing to the matching id on the segmentation sheet,
                ' so ids are typed only once. mySegmentRange is still C5 there, so row iCount
                ' links to B(5 + iCount); the first becomes ='SheetName'!$B$5.
                myDiscriminationRange.Offset(iCount, -1).Formula = "='" & mySheetSegmentation.Name & "'!" & mySegmentRange.Offset(iCount, -1).Address
            Next

            ' Here the grid covers the whole area, including the heading row and id column. The
            ' dashed outline on the same range is applied after it, so it wins on the outer edges.
            myRange = mySheetDiscrimination.Range(myDiscriminationRange.Offset(-1, -1), myDiscriminationRange.Offset(subjectsCount - 1, discriminatorsCount - 1))
            With myRange
                .BorderAround(excel.XlLineStyle.xlContinuous, excel.XlBorderWeight.xlThin)
                With .Borders(excel.XlBordersIndex.xlInsideVertical)
                    .LineStyle = excel.XlLineStyle.xlContinuous
                    .Weight = excel.XlBorderWeight.xlThin
                    .ColorIndex = excel.XlColorIndex.xlColorIndexAutomatic
                End With
                With .Borders(excel.XlBordersIndex.xlInsideHorizontal)
                    .LineStyle = excel.XlLineStyle.xlContinuous
                    .Weight = excel.XlBorderWeight.xlThin
                    .ColorIndex = excel.XlColorIndex.xlColorIndexAutomatic
                End With

                .BorderAround(excel.XlLineStyle.xlDash, excel.XlBorderWeight.xlMedium)
            End With
            Trace.WriteLine("     Cluster Template:  Discrimination Finished")
            Trace.Flush()

        End If
        ' Leaves the user on the segmentation sheet, where the ids and segmentation values are
        ' entered.
        mySheetSegmentation.Activate()

    End Sub

End Class
