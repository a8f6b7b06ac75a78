' Builds a blank choice-data entry template on _wksMNLTmpl, anchored at cell B2, and then records
' the block's size and address in MNLPref. FormatTemplate drives the work: it writes the titles
' and headings, creates a case and an alternative column only when those counts exceed 1, and
' calls the helpers to fill each column. All methods share the cursor fields _iRow and _iCol, read
' as offsets from _rngChData, so the helpers only work after FormatTemplate has set them. Each
' respondent gets _iCases * _iAlternatives data rows, so the block has _iRespondents * _iCases *
' _iAlternatives data rows below one heading row. Respondent 1 gets literal case and alternative
' values, and later respondents get formulas that echo them.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class MNLAnalysis

#Region " private Format Code "

    '   _iRow and _iCol represent the top left corner of the Choice Data block
    '   Hence, the formatting is moving away from from the top left corner of the Choice Data Block
    Private Sub FormatTemplate()

        ' Reset the cursor first. Every Offset below and in the helpers is measured from
        ' _rngChData, so a value left over from an earlier run would shift the whole layout.
        _iRow = 0
        _iCol = 0

        ' Each stage writes a trace line with an H:mm:ss:ffff timestamp and flushes it at once, so
        ' the log shows how long each formatting step took.
        Trace.WriteLine("    Starting to write actual template" & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        Dim stText As String
        Dim iColTemp As Integer

        ' All later positions are offsets from this anchor, so changing this one address moves the
        ' entire template.
        _rngChData = _wksMNLTmpl.Range("B2")

        '       print choice data (axis information):
        '       this requires:
        '           enter respondents at the top left corner (_iRow = 0 and _iCol = 0) and set _iCol
        '           add an indicator for the Cases (or not)
        '           add an indicator for the Alternatives (or not)

        '       Background Information:
        '       The Row,Col reference to _iRow and _iCol is the top left hand corner of the choice data block
        '       This location has not been formatted as of yet

#Region " Choice data Area "


        Trace.WriteLine("       Creating Horizontal Axis area" & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        ' Counted by position, these arguments give size 14, bold, italic and color index 41. The
        ' centre value fills the last slot, VerAlign, so HorAlign keeps its general default.
        SetCell(_rngChData.Offset(_iRow, _iCol), "Choice Data", 14, True, True, 41, , , , Excel.XlHAlign.xlHAlignCenter)

        '       stText replace this text 
        stText = "Enter observations id (e.g., respondent's name), "

        ' The instruction text names only the axes that later get their own column, because it
        ' uses the same "> 1" tests as the column-creation blocks below.
        If _iCases > 1 Then
            stText = stText & "cases, "
        End If

        If _iAlternatives > 1 Then
            stText = stText & "alternatives, "
        End If

        stText = stText & "choice and independent variables."

        _iRow = _iRow + 1

        SetCell(_rngChData.Offset(_iRow, _iCol), stText, 10, True, , 48, , , , Excel.XlHAlign.xlHAlignCenter)

        ' After this step _iRow is 2 and stays on the heading row for the rest of the method. Data
        ' rows run from _iRow + 1 to _iRow + N, where N = respondents * cases * alternatives.
        _iRow = _iRow + 1

        _wksMNLTmpl.Columns(_rngChData.Column).ColumnWidth = 20

        SetCell(_rngChData.Offset(_iRow, _iCol), "Observations / Choice data", 10, True, , , , True, , Excel.XlHAlign.xlHAlignCenter)

#Region " Format Respondents Headings "

        Trace.WriteLine("       formatting respondents headings " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        ' The range covers the heading cell plus N data rows in the id column. Example: 3
        ' respondents, 2 cases and 2 alternatives give N = 12, so offsets 2..14 cover B4:B16.
        FormatRespondentsHeadings(_wksMNLTmpl.Range(_rngChData.Offset(_iRow, _iCol), _rngChData.Offset(_iRow + _iRespondents * _iCases * _iAlternatives, _iCol)))

#End Region

        Trace.WriteLine("       adding respondents text  " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        ' AddRespondentsText reads _iRow as the heading row, so it must run before _iRow changes.
        AddRespondentsText()

#Region " Format Case Heading and Enter Case Numbers "

        ' iColTemp ends as the offset of the last axis column. Because _iCol is 0 here, that is 0
        ' with no extra axis, 1 with one axis and 2 with both.
        iColTemp = _iCol

        If _iCases > 1 Then

            Trace.WriteLine("       adding Cases text " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()

            ' The case column sits directly right of the id column.
            iColTemp += 1

            _wksMNLTmpl.Columns(_rngChData.Offset(0, iColTemp).Column).ColumnWidth = 10

            SetCell(_rngChData.Offset(_iRow, iColTemp), "Cases", 10, True, , , , True, Excel.XlHAlign.xlHAlignCenter, Excel.XlVAlign.xlVAlignCenter)
            AddCasesText(iColTemp)

        End If

#End Region

#Region " Format Alternative Heading and Enter Alternative Numbers "

        If _iAlternatives > 1 Then

            Trace.WriteLine("       adding Alternatives text " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()

            ' The alternative column follows the case column when there is one, and otherwise sits
            ' directly right of the id column.
            iColTemp += 1
            _wksMNLTmpl.Columns(_rngChData.Offset(0, iColTemp).Column).ColumnWidth = 12.43

            SetCell(_rngChData.Offset(_iRow, iColTemp), "Alternatives", 10, True, , , , True, Excel.XlHAlign.xlHAlignCenter, Excel.XlVAlign.xlVAlignCenter)
            AddAlternativesText(iColTemp)

        End If

#End Region

#End Region ' Choice data Area for Axis information

#Region " Independent variables Area "

#Region " Format Independent Variables Headings "

        Trace.WriteLine("       formatting independent variables headings " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        ' All four branches give the last offset as 1 + (number of axis columns) + _iVariables,
        ' which spans the id, axis, choice and variable columns. Example: both axes and 4
        ' variables give offsets 0..7, which is B4:I4. If either count is below 1, no branch
        ' matches and no heading fill is drawn.
        If _iCases = 1 And _iAlternatives = 1 Then
            FormatVariablesHeadings(_wksMNLTmpl.Range(_rngChData.Offset(_iRow, _iCol), _rngChData.Offset(_iRow, _iCol + 1 + _iVariables)))
        ElseIf _iCases > 1 And _iAlternatives > 1 Then
            FormatVariablesHeadings(_wksMNLTmpl.Range(_rngChData.Offset(_iRow, _iCol), _rngChData.Offset(_iRow, _iCol + 2 + 1 + _iVariables)))
        ElseIf _iCases > 1 And _iAlternatives = 1 Then
            FormatVariablesHeadings(_wksMNLTmpl.Range(_rngChData.Offset(_iRow, _iCol), _rngChData.Offset(_iRow, _iCol + 1 + 1 + _iVariables)))
        ElseIf _iCases = 1 And _iAlternatives > 1 Then
            FormatVariablesHeadings(_wksMNLTmpl.Range(_rngChData.Offset(_iRow, _iCol), _rngChData.Offset(_iRow, _iCol + 1 + 1 + _iVariables)))
        End If

#End Region

        '       Choice (0/1)
        SetCell(_rngChData.Offset(_iRow, _iCol + (iColTemp + 1)), "Choice (0/1)", 10, True, , , , True, Excel.XlHAlign.xlHAlignCenter, Excel.XlVAlign.xlVAlignCenter)


        ' Only the first data row of the choice column gets placeholder text. Example: with both
        ' axes the choice column is offset 3, column E.
        SetCell(_rngChData.Offset(_iRow + 1, _iCol + (iColTemp + 1)), "Enter choice here", 10, False, , , , True, Excel.XlHAlign.xlHAlignCenter, Excel.XlVAlign.xlVAlignCenter)
        ' Writing "" clears the rest of the choice column, so values from an earlier template on
        ' this sheet do not survive.
        SetCell(_wksMNLTmpl.Range(_rngChData.Offset(_iRow + 2, _iCol + (iColTemp + 1)), _rngChData.Offset(_iRow + _iRespondents * _iCases * _iAlternatives, _iCol + (iColTemp + 1))), _
                "", 10, False, , , , True, Excel.XlHAlign.xlHAlignCenter, Excel.XlVAlign.xlVAlignCenter)

#Region " Add Independent Variables Text "

        Trace.WriteLine("       adding independent variable text " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        '   _iCol marks that start of the Axis area and needs to move to the first independent variable
        _iCol = _iCol + iColTemp
        ' AddVariablesText places label iVar at _iCol + 1 + iVar. After the shift, variable 1
        ' lands at iColTemp + 2, directly right of the choice column.
        AddVariablesText()
        '   now that Variables have been added, _iCol marks the start of the Axis area once again. 
        _iCol = _iCol - iColTemp

#End Region

        ' The data grid skips the id column and the heading row but covers the axis, choice and
        ' variable columns. With the example counts it is C5:I16.
        FormatDataArea(_wksMNLTmpl.Range(_rngChData.Offset(_iRow + 1, _iCol + 1), _rngChData.Offset(_iRow + _iRespondents * _iCases * _iAlternatives, _iCol + (iColTemp + 1) + _iVariables)))
        ' This blanks every variable cell first. The placeholder on the next line is written
        ' afterwards, because doing it the other way round would erase it.
        SetCell(_wksMNLTmpl.Range(_rngChData.Offset(_iRow + 1, _iCol + (iColTemp + 1) + 1), _rngChData.Offset(_iRow + _iRespondents * _iCases * _iAlternatives, _iCol + (iColTemp + 1) + _iVariables)), _
                "", 10, False, , , , True, Excel.XlHAlign.xlHAlignCenter, Excel.XlVAlign.xlVAlignCenter)
        SetCell(_rngChData.Offset(_iRow + 1, _iCol + (iColTemp + 1) + 1), "Enter variable 1 here", 10, False, , , , True, Excel.XlHAlign.xlHAlignCenter, Excel.XlVAlign.xlVAlignCenter)

        ' The dashed outline includes the heading row. It is drawn after the thin borders, so it
        ' replaces them on the block's outer edges.
        _wksMNLTmpl.Range(_rngChData.Offset(_iRow, _iCol), _rngChData.Offset(_iRow + _iRespondents * _iCases * _iAlternatives, _iCol + (iColTemp + 1) + _iVariables)).BorderAround(Excel.XlLineStyle.xlDash, Excel.XlBorderWeight.xlMedium, Excel.XlColorIndex.xlColorIndexAutomatic)

        '   Set the values for the MNL Preferences.
        MNLPref.IdPresent = CStr(1)

        ' The counts saved here must match the layout just drawn, because every respondent block
        ' is assumed to span Cases * Alternatives rows.
        MNLPref.Cases = _iCases
        MNLPref.Alternatives = _iAlternatives

        ' This is the same heading-to-last-data-row block that was outlined above, prefixed with
        ' the sheet name. Range.Address is absolute by default, so the example gives $B$4:$I$16.
        MNLPref.ChoiceCellRange = "''" & _wksMNLTmpl.Name & "'!" & _wksMNLTmpl.Range(_rngChData.Offset(_iRow, _iCol), _rngChData.Offset(_iRow + _iRespondents * _iCases * _iAlternatives, _iCol + (iColTemp + 1) + _iVariables)).Address

#End Region

    End Sub

#End Region

    ''' <summary>
    ''' Shades the id column from the heading cell down with fill color index 15, a thin outline and
    ''' thin lines between rows.
    ''' </summary>
    Private Sub FormatRespondentsHeadings(ByVal fillInRange As Excel.Range)

        Trace.WriteLine("       formatting respondent headings for " & fillInRange.Address(, ).ToString & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        fillInRange.Interior.ColorIndex = 15
        fillInRange.Interior.Pattern = Excel.XlPattern.xlPatternSolid
        fillInRange.BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin, Excel.XlColorIndex.xlColorIndexAutomatic)
        ' A single cell has no inner edges, so the guard skips the inside border for a one-cell
        ' range.
        If fillInRange.Columns.Count > 1 Or fillInRange.Rows.Count > 1 Then
            With fillInRange.Borders(Excel.XlBordersIndex.xlInsideHorizontal)
                .LineStyle = Excel.XlLineStyle.xlContinuous
                .Weight = Excel.XlBorderWeight.xlThin
                .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
            End With
        End If

        Trace.WriteLine("       formated respondent headings for " & fillInRange.Address(, ).ToString & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

    End Sub

    ''' <summary>
    ''' The same shading as FormatRespondentsHeadings, but for the one-row heading strip, so the
    ''' inner lines are vertical.
    ''' </summary>
    Private Sub FormatVariablesHeadings(ByVal fillInRange As Excel.Range)

        Trace.WriteLine("       formatting independent variables headings for " & fillInRange.Address(, ).ToString & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        fillInRange.Interior.ColorIndex = 15
        fillInRange.Interior.Pattern = Excel.XlPattern.xlPatternSolid
        fillInRange.BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin, Excel.XlColorIndex.xlColorIndexAutomatic)
        If fillInRange.Columns.Count > 1 Or fillInRange.Rows.Count > 1 Then
            With fillInRange.Borders(Excel.XlBordersIndex.xlInsideVertical)
                .LineStyle = Excel.XlLineStyle.xlContinuous
                .Weight = Excel.XlBorderWeight.xlThin
                .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
            End With
        End If

        Trace.WriteLine("       formated independent variables headings for " & fillInRange.Address(, ).ToString & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

    End Sub

    ''' <summary>
    ''' Writes one id placeholder on the first row of each respondent's block, leaving that block's
    ''' other rows empty.
    ''' </summary>
    Private Sub AddRespondentsText()

        '   The Row,Col reference to _iRow and _iCol is the top left hand corner of the choice data block
        Dim iRow As Integer = _iRow + 1
        Dim i As Integer

        ' Every branch below amounts to a step of _iCases * _iAlternatives rows. Example: with 2
        ' cases and 2 alternatives the ids land at offsets 3, 7 and 11. If a count is below 1, no
        ' branch matches and each id overwrites the same row.
        For i = 1 To _iRespondents

            '       Enter Respondents Heading
            SetCell(_rngChData.Offset(iRow, _iCol), "Enter id " & i & " here", 10, False, , , , True, Excel.XlHAlign.xlHAlignGeneral, Excel.XlVAlign.xlVAlignCenter)

            '       Next
            If (_iCases = 1) And (_iAlternatives = 1) Then
                iRow = iRow + 1
            ElseIf (_iCases > 1) And (_iAlternatives > 1) Then
                iRow = iRow + _iCases * _iAlternatives
            ElseIf (_iCases > 1) And (_iAlternatives = 1) Then
                iRow = iRow + _iCases
            ElseIf (_iCases = 1) And (_iAlternatives > 1) Then
                iRow = iRow + _iAlternatives
            End If

        Next

    End Sub

    ''' <summary>
    ''' Puts each case number on the first row of its case group, one group being _iAlternatives
    ''' rows long.
    ''' </summary>
    Private Sub AddCasesText(ByVal ColumnNo As Integer)

        Dim iRow As Integer = _iRow + 1
        Dim iRes As Integer
        Dim iCases As Integer
        Dim stCell As String

        For iRes = 1 To _iRespondents
            For iCases = 1 To _iCases


                ' Respondent 1 gets literal numbers. Every later respondent gets formulas that
                ' point back to respondent 1, so editing those first cells updates all the others.
                If iRes = 1 Then

                    '       First Respondent will have cases, 1, 2, 3, 4....

                    SetCell(_rngChData.Offset(iRow, ColumnNo), iCases, 10, False, , , , True, Excel.XlHAlign.xlHAlignCenter, Excel.XlVAlign.xlVAlignCenter)

                Else

                    '       Cases in respondent pair or larger can equal the matching cases in the respondent pair 
                    '       above it, etc. starting with respondent 1.

                    With _rngChData.Offset(iRow, ColumnNo)

                        '   Using the formatting to eliminate any values that may have been placed into 
                        '   this cell in the past. 

                        stCell = _rngChData.Offset(iRow - (iRes - 1) * (_iCases * _iAlternatives), ColumnNo).Address(, )
                        ' Removing "$" makes the reference relative. Example: respondent 2, case 1
                        ' is at iRow 7, and 7 - 1 * 4 = 3 points to offset 3 in column C, giving
                        ' =IF(C5<>"",C5,"").
                        stCell = stCell.Replace("$", "")
                        .Formula = "=IF(" & stCell & "<>""""," & stCell & ",""""" & ")"
                        .Font.Size = 10
                        .Font.Bold = False
                        .Font.Italic = False
                        .Font.ColorIndex = 0
                        ' The formula cells are locked, while SetCell leaves entry cells unlocked.
                        ' Locking only takes effect once the sheet is protected.
                        .Locked = True
                        .WrapText = True
                        .HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                        .VerticalAlignment = Excel.XlVAlign.xlVAlignCenter

                    End With

                End If

                ' Each case group is _iAlternatives rows tall, so the row steps by that many.
                If _iAlternatives = 1 Then

                    '       if the alternative is 1, then iRow = iRow + 1
                    iRow = iRow + 1

                ElseIf _iAlternatives > 1 Then

                    '       if the alternative > 1, then iRow = iRow + # of Alternatives

                    iRow = iRow + _iAlternatives

                End If

            Next
        Next

    End Sub

    ''' <summary>
    ''' Fills every data row with its alternative. Literal labels from GetAlternatives appear only
    ''' in the first alternative block, and every other row holds a formula that echoes it.
    ''' </summary>
    Private Sub AddAlternativesText(ByVal ColumnNo As Integer)
        Dim iRow As Integer = _iRow + 1
        Dim iRes As Integer
        Dim iCases As Integer
        Dim iAlt As Integer

        Dim stCell As String

        For iRes = 1 To _iRespondents

            If _iCases > 1 Then

                For iCases = 1 To _iCases
                    For iAlt = 1 To _iAlternatives
                        ' Only respondent 1's first case gets literal labels. All other rows point
                        ' to row _iRow + 1 + (iAlt - 1) of that first block. Example: with 2
                        ' alternatives, offsets 5 and 6, 7 and 8 and so on in column D refer to D5
                        ' and D6.
                        If iRes = 1 And iCases = 1 Then


                            SetCell(_rngChData.Offset(iRow, ColumnNo), GetAlternatives(iAlt), 10, False, , , , True, Excel.XlHAlign.xlHAlignCenter, Excel.XlVAlign.xlVAlignCenter)

                        Else

                            With _rngChData.Offset(iRow, ColumnNo)

                                stCell = _rngChData.Offset(_iRow + 1 + (iAlt - 1), ColumnNo).Address(, )
                                stCell = stCell.Replace("$", "")
                                .Formula = "=IF(" & stCell & "<>""""," & stCell & ",""""" & ")"
                                .Font.Size = 10
                                .Font.Bold = False
                                .Font.Italic = False
                                .Font.ColorIndex = 0
                                .Locked = True
                                .WrapText = True
                                .HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                                .VerticalAlignment = Excel.XlVAlign.xlVAlignCenter

                            End With

                        End If

                        ' Every row holds exactly one alternative, so the row always steps by 1.
                        iRow = iRow + 1

                    Next
                Next

            Else

                ' With no case column, each respondent block is just _iAlternatives rows, so
                ' respondent 1's rows get the literal labels.
                For iAlt = 1 To _iAlternatives
                    If iRes = 1 Then
                        '       starting a new respondent group, cases are just 1, 2, 3, 4,....
                        '       till a new respondent is added
                        '       iCases = 1 at the first respondent starting point

                        SetCell(_rngChData.Offset(iRow, ColumnNo), GetAlternatives(iAlt), 10, False, , , , True, Excel.XlHAlign.xlHAlignCenter, Excel.XlVAlign.xlVAlignCenter)

                    Else

                        With _rngChData.Offset(iRow, ColumnNo)

                            stCell = _rngChData.Offset(_iRow + 1 + (iAlt - 1), ColumnNo).Address(, )
                            stCell = stCell.Replace("$", "")
                            .Formula = "=IF(" & stCell & "<>""""," & stCell & ",""""" & ")"
                            .Font.Size = 10
                            .Font.Bold = False
                            .Font.Italic = False
                            .Font.ColorIndex = 0
                            .Locked = True
                            .WrapText = True
                            .HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                            .VerticalAlignment = Excel.XlVAlign.xlVAlignCenter

                        End With

                    End If

                    iRow = iRow + 1

                Next
            End If

        Next

    End Sub

    ''' <summary>
    ''' Writes the variable labels on the heading row. The column offset is correct only while the
    ''' caller has moved _iCol to the last axis column.
    ''' </summary>
    Private Sub AddVariablesText()

        Dim iVar As Integer

        For iVar = 1 To _iVariables

            ' The width is set before the text, and the wrap text that SetCell applies keeps long
            ' placeholder labels inside these 10-wide columns.
            _wksMNLTmpl.Columns(_rngChData.Offset(_iRow, _iCol + 1 + iVar).Column).ColumnWidth = 10

            SetCell(_rngChData.Offset(_iRow, _iCol + 1 + iVar), "Enter variable label " & iVar & " here", 10, False, , , , True, Excel.XlHAlign.xlHAlignCenter, Excel.XlVAlign.xlVAlignCenter)

        Next

    End Sub

    ''' <summary>
    ''' Draws thin borders around and inside the data grid. It checks columns and rows separately,
    ''' so a one-column or one-row grid skips the missing inner edge.
    ''' </summary>
    Private Sub FormatDataArea(ByVal fillInRange As Excel.Range)

        Trace.WriteLine("       formatting data area for " & fillInRange.Address(, ).ToString & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        fillInRange.BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin, Excel.XlColorIndex.xlColorIndexAutomatic)
        If fillInRange.Columns.Count > 1 Then
            With fillInRange.Borders(Excel.XlBordersIndex.xlInsideVertical)
                .LineStyle = Excel.XlLineStyle.xlContinuous
                .Weight = Excel.XlBorderWeight.xlThin
                .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
            End With
        End If
        If fillInRange.Rows.Count > 1 Then
            With fillInRange.Borders(Excel.XlBordersIndex.xlInsideHorizontal)
                .LineStyle = Excel.XlLineStyle.xlContinuous
                .Weight = Excel.XlBorderWeight.xlThin
                .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
            End With
        End If

        Trace.WriteLine("       formated data area for " & fillInRange.Address(, ).ToString & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

    End Sub

    ''' <summary>
    ''' Overwrites the value and every format property on each call. Omitted arguments therefore
    ''' reset bold, italic, color, lock and wrap to their defaults. The value is a String parameter,
    ''' so numbers passed in, such as case numbers, arrive as their text.
    ''' </summary>
    Private Sub SetCell(ByVal rng As Excel.Range, ByVal value As String, Optional ByVal size As Integer = 10, Optional ByVal bold As Boolean = False, Optional ByVal italic As Boolean = False, Optional ByVal colorIndex As Integer = 0, Optional ByVal locked As Boolean = False, Optional ByVal wrapText As Boolean = False, Optional ByVal HorAlign As Excel.XlHAlign = Excel.XlHAlign.xlHAlignGeneral, Optional ByVal VerAlign As Excel.XlHAlign = Excel.XlHAlign.xlHAlignCenter)

        With rng

            .Value = value
            .Font.Size = size
            .Font.Bold = bold
            .Font.Italic = italic
            .Font.ColorIndex = colorIndex
            .Locked = locked
            .WrapText = wrapText
            .HorizontalAlignment = HorAlign
            .VerticalAlignment = VerAlign

        End With

    End Sub

    ''' <summary>
    ''' Supplies the label for alternative "index", which starts at 1, according to the current job
    ''' type.
    ''' </summary>
    Private Function GetAlternatives(ByVal index As Integer) As String
        Select Case _CurrentJob

            Case enMNL.SimpleTemplate

                GetAlternatives = "Enter alternative " & index & " here"

            Case enMNL.InteractiveTemplate

                ' The 1-based index is shifted to the list's zero-based position. An index beyond
                ' the list's length fails here.
                GetAlternatives = frmIATmpl.SelAlternative.AlternativeList.Item(index - 1).ToString

            Case Else

                ' Other job types get a warning text that includes the index, so the template
                ' still fills instead of stopping.
                GetAlternatives = "Warning in MNL>>GetAlternatives: Failing Gracefully " & index

        End Select

    End Function

End Class
