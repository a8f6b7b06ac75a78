Option Explicit On
Imports Microsoft.Office.Interop.Excel

Partial Public Class ConjointUtility

    ''' <summary>
    ''' Returns True when the caller's useOrdering flag is set or any attribute is not Unordered.
    ''' With zero attributes and the flag off, it returns False.
    ''' </summary>
    Public Shared Function shouldUseOrdering(ByVal study As StudyDesign, ByVal useOrdering As Boolean) As Boolean
        'begin with precedence for command line value specified
        If (useOrdering) Then
            Return (True)
        End If

        'if any attribute has ordering on, definitely use ordering
        For i As Integer = 0 To study.getNumAttributes - 1
            If (study.getOrdering(i) <> ConjointLib.StudyDesign.OrderingCode.Unordered) Then
                Return (True)
            End If
        Next i
        'all attributes are unordered so don't use ordering
        Return (False)
    End Function

    ''' <summary>
    ''' Writes one ordering cell per attribute in a single column to the right of designRange, with
    ''' a bold "Ordering" header one row above. Formatting failures are traced and skipped so the
    ''' values are still written.
    ''' </summary>
    Public Shared Function WriteStudyDesignOrdering( _
            ByVal applicationObject As Object, ByVal sheet As Object, ByVal study As StudyDesign, ByVal maxLevels As Integer, _
            ByVal startingRow As Integer, ByVal writeToHidden As Boolean, ByVal designRange As Object) As Object
        ''*****************************************************************************
        ''
        ''Purpose: create Excel output into given sheet to represent the given
        ''         Conjoint Study Design, with levels of Excel output to
        ''         have a maximum of maxLevels from this method
        '' for titles start in designRange and we'll add the
        '' third row down and two down aligned left in the column as
        '' headers to describe the level names we write.
        ''
        '' Note: there is a C++ version of this function in conjoint.cpp
        '' which should be maintained in the same way as this one, if possible.
        ''
        ''Inputs: 1. current excel application
        ''        2. current excel sheet
        ''        3. current conjoint design
        ''        4. maximum levels to put out
        ''        5. starting row in sheet
        ''        6. writing to hidden?
        ''        7. range header to start writing into on sheet
        ''Results: data is put onto current sheet
        ''
        ''*****************************************************************************
        Trace.WriteLine("CU_WSDO00010")

        ' Skips one column past the right edge of designRange. For example, a design in B:D (3
        ' columns) gives an offset of 4, so output starts in F and E stays blank.
        Dim upperLeftCell As Object = CType(designRange.Offset(0, designRange.Columns.Count + 1).Cells(1, 1), Range)
        Dim usedRange As Object
        Try
            ' The header is the single cell one row above the first ordering cell.
            usedRange = sheet.Range(upperLeftCell.Offset(-1, 0), upperLeftCell.Offset(-1, 0))
        Catch ex As Exception
            usedRange = upperLeftCell.Offset(-1, 0)
        End Try
        Try
            usedRange.Interior.ColorIndex = 15 'light grey
            usedRange.Interior.Pattern = XlPattern.xlPatternSolid
            usedRange.BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin)
            If (usedRange.Columns.Count > 1) Then
                With usedRange.Borders(XlBordersIndex.xlInsideVertical)
                    .LineStyle = XlLineStyle.xlContinuous
                    .Weight = XlBorderWeight.xlThin
                    .ColorIndex = XlColorIndex.xlColorIndexAutomatic
                End With
            End If

            ' Setting these on one cell changes the whole row's height and the whole column's
            ' width.
            usedRange.RowHeight = 30
            usedRange.ColumnWidth = 20
        Catch ex As Exception
            Trace.WriteLine("CU_WSDO00100: failed to handle formatting.  Continuing with output. " & ex.Message)
        End Try

        'fill headers on first two rows for data you enter
        upperLeftCell.Offset(-1, 0).Value = "Ordering"
        ' Unlocked so the header stays editable if the sheet is protected.
        upperLeftCell.Offset(-1, 0).Locked = False
        upperLeftCell.Offset(-1, 0).Font.Bold = True

        'Put out declarations for each attribute level
        Dim ordering As String
        For attrIndex As Integer = 0 To study.getNumAttributes - 1
            ordering = cstrUnordered
            ' Only the sign of the ordering code is used: negative means Decreasing, positive
            ' means Increasing, and zero means Unordered.
            If (study.getOrdering(attrIndex) < 0) Then
                ordering = cstrDecreasing
            ElseIf (study.getOrdering(attrIndex) > 0) Then
                ordering = cstrIncreasing
            End If
            ' Assigning to the Range sets its default Value.
            upperLeftCell.offset(attrIndex, 0) = ordering
            upperLeftCell.Offset(attrIndex, 0).WrapText = True
        Next

        usedRange = sheet.Range(upperLeftCell, upperLeftCell.Offset(study.getNumAttributes - 1, 0))

        'Put out dividers for current The Quest default look
        Try
            usedRange.BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin)
            If (usedRange.Columns.Count > 1) Then
                With usedRange.Borders(XlBordersIndex.xlInsideVertical)
                    .LineStyle = XlLineStyle.xlContinuous
                    .Weight = XlBorderWeight.xlThin
                    .ColorIndex = XlColorIndex.xlColorIndexAutomatic
                End With
            End If
            With usedRange.Borders(XlBordersIndex.xlInsideHorizontal)
                .LineStyle = XlLineStyle.xlContinuous
                .Weight = XlBorderWeight.xlThin
                .ColorIndex = XlColorIndex.xlColorIndexAutomatic
            End With
        Catch ex As Exception
            Trace.WriteLine("CU_WSDO00600: failed to handle formatting.  Continuing with output. " & ex.Message)
        End Try

        'now put names of attribute/levels into this cell range header below
        Try
            usedRange = sheet.Range(upperLeftCell.Offset(0, 0), upperLeftCell.Offset(study.getNumAttributes - 1, 0))
            'Put out dividers for current The Quest default look
            usedRange.BorderAround(XlLineStyle.xlDash, XlBorderWeight.xlMedium)
            'format cells as text since they might be 1 and 0's found on ChooseDesign's from CBC difficulties
            usedRange.NumberFormat = "@"
            usedRange.VerticalAlignment = Constants.xlCenter
            usedRange.Columns(1).HorizontalAlignment = Constants.xlCenter
        Catch ex As Exception
            Trace.WriteLine("CU_WSDO00800: failed to handle formatting.  Continuing with output. " & ex.Message)
        End Try

        ' usedRange here is the column of ordering cells, one per attribute.
        If (writeToHidden) Then
            'record the generated range formatted because must parse subranges after
            WriteRangeToHiddenSheet(applicationObject.ActiveWorkbook, "study design ordering", usedRange)
        End If

        Trace.WriteLine("CU_WSDO09999")
        ' Returns the same rows shifted one column left, into the blank column between the design
        ' and the ordering.
        Return (usedRange.Offset(0, -1))

    End Function

End Class
