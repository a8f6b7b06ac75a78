' Reads and checks the worksheet ranges that feed a conjoint study, against a StudyDesign. Values
' stored in the hidden sheet are read by label. The Validate functions check header labels or cell
' contents. On the first problem they show a message box and return False. The Read routines fill
' ByRef arrays whose sizes come from the range, with the header row excluded. The ranges share one
' layout: an optional leading ID column, then one column per level in design order, attribute by
' attribute, then either per-attribute importances (self-explicated) or an optional weight column
' (partworths). GenerateSelfExplicatedPartWorths takes the rank-then-importance rows that
' ReadSelfExplicated builds and turns them into partworths.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class ConjointUtility

    ''' <summary>
    ''' Finds the sheet named HiddenSheetName and asks FindLabelInHiddenSheet for the row holding
    ''' the label. It then returns column B of that row converted with CDbl; for example, a label
    ''' found at row 5 reads cell B5. It returns hiddenwsNoValue when the sheet is absent, the row
    ''' lookup gives -1 or less, or the conversion throws.
    ''' </summary>
    Public Shared Function ReadDoubleFromHiddenSheet(ByVal wb As Excel.Workbook, ByVal label As String) As Double
        Dim hiddenCell As Excel.Range
        Dim i As Integer
        Dim n As Integer

        Dim active As Object

        active = wb.ActiveSheet
        n = wb.Sheets.Count

        For i = 1 To n
            If wb.Sheets(i).Name = HiddenSheetName Then
                Dim x As Integer
                x = FindLabelInHiddenSheet(wb.Sheets(i), label)
                If x > -1 Then
                    Try
                        ' Assigning to the function name and then leaving with Exit Function
                        ' returns the converted value, so the first matching sheet decides the
                        ' result.
                        hiddenCell = wb.Sheets(i).Range("B" & x.ToString)
                        ReadDoubleFromHiddenSheet = CDbl(hiddenCell.Value)
                        Exit Function
                    Catch
                        Return hiddenwsNoValue
                    End Try
                End If
            End If
        Next i

        Return hiddenwsNoValue

    End Function

    ''' <summary>
    ''' Works the same way as ReadDoubleFromHiddenSheet, except that the cell goes through CInt.
    ''' CInt rounds fractional values to the nearest integer, with halves going to the even
    ''' neighbour: 2.5 gives 2 and 3.5 gives 4.
    ''' </summary>
    Public Shared Function ReadNumberFromHiddenSheet(ByVal wb As Excel.Workbook, ByVal label As String) As Integer
        Dim hiddenCell As Excel.Range
        Dim i As Integer
        Dim n As Integer

        Dim active As Object

        active = wb.ActiveSheet
        n = wb.Sheets.Count

        For i = 1 To n
            If wb.Sheets(i).Name = HiddenSheetName Then
                Dim x As Integer
                x = FindLabelInHiddenSheet(wb.Sheets(i), label)
                If x > -1 Then
                    Try
                        hiddenCell = wb.Sheets(i).Range("B" & x.ToString)
                        ReadNumberFromHiddenSheet = CInt(hiddenCell.Value)
                        Exit Function
                    Catch
                        Return hiddenwsNoValue
                    End Try
                End If
            End If
        Next i

        Return hiddenwsNoValue
    End Function

#Region "input wizard methods"

    ''' <summary>
    ''' Checks only the header row, not the data. First come the level labels in design order,
    ''' starting at column 1 (or 2 when an ID column leads), then one label per attribute. Example:
    ''' two attributes with 3 and 2 levels and an ID column means levels in columns 2 to 6 and
    ''' attribute names in columns 7 and 8. The range width is not checked, so extra columns to the
    ''' right are ignored.
    ''' </summary>
    Protected Shared Function ValidateSelfExplicated(ByVal dsgn As StudyDesign, _
                                                     ByVal range As Excel.Range, _
                                                     ByVal ignoreFirstColumn As Boolean) As Boolean

        Dim i As Integer
        Dim colNum As Integer = 1

        If ignoreFirstColumn Then
            colNum = colNum + 1
        End If

        Dim l As Integer
        Dim a As Integer
        Dim lvlLabel As String
        Dim value As Double
        For i = 0 To dsgn.getNumAttributes - 1
            For l = 0 To dsgn.getNumLevels(i) - 1
                lvlLabel = CType(range.Cells(1, colNum).Value2, String)
                ' Each level must sit in its exact position; a label that is right but in the
                ' wrong position is reported as not existing in that attribute.
                If lvlLabel <> dsgn.getLevels(i, l) Then
                    MsgBox("Level " & lvlLabel & " does not exist in Attribute " & dsgn.getAttribute(i) & ".", MsgBoxStyle.Critical, "Conjoint Analysis")
                    Return False
                End If
                colNum = colNum + 1
            Next
        Next

        ' colNum carries on from the end of the level block, so the attribute headers must follow
        ' the last level column directly.
        Dim attrLabel As String
        For i = 0 To dsgn.getNumAttributes - 1
            attrLabel = CType(range.Cells(1, colNum).Value2, String)
            If attrLabel <> dsgn.getAttribute(i) Then
                MsgBox("Attribute " & attrLabel & " does not exist.", MsgBoxStyle.Critical, "Conjoint Analysis")
                Return False
            End If
            colNum = colNum + 1
        Next

        Return True

    End Function

    ''' <summary>
    ''' First requires the range width to equal the total level count plus one for each optional
    ''' column, then checks the level headers in order. Example: levels 3+2=5 with both an ID column
    ''' and a weight column requires exactly 7 columns.
    ''' </summary>
    Protected Shared Function ValidatePartworths(ByVal dsgn As StudyDesign, _
                                                 ByVal range As Excel.Range, _
                                                 ByVal ignoreFirst As Boolean, _
                                                 ByVal ignoreLast As Boolean) As Boolean

        Dim i As Integer
        Dim l As Integer
        Dim lc As Integer
        Dim numcols As Integer = 1
        Dim c As Integer
        Dim lvlLabel As String
        Dim nl As Integer

        If ignoreFirst Then
            numcols = numcols + 1
        End If

        lc = 0

        'count the levels of all attributes
        For i = 0 To dsgn.getNumAttributes - 1
            For l = 0 To dsgn.getNumLevels(i) - 1
                lc = lc + 1
            Next
        Next

        If ignoreFirst Then
            lc = lc + 1 'ignore first column
        End If

        If ignoreLast Then
            lc = lc + 1 'ignore last column
        End If

        Dim lvlmsg As String
        ' The message is chosen by which optional columns were expected. Each branch traces the
        ' tag CNJVPW0710 with a letter A to D, followed by the actual and expected column counts.
        If range.Columns.Count <> lc Then
            If ignoreFirst And ignoreLast Then
                lvlmsg = "Selected partworth range does not reflect the correct number" _
                + " of levels, the respondent ID column and respondent weights."
                Trace.WriteLine("CNJVPW0710: A: " + CStr(range.Columns.Count) + "<>" + CStr(lc))
                Trace.Flush()
            ElseIf ignoreLast Then
                lvlmsg = "Selected partworth range does not reflect the correct number" _
                + " of levels and respondent weights."
                Trace.WriteLine("CNJVPW0710: B: " + CStr(range.Columns.Count) + "<>" + CStr(lc))
                Trace.Flush()
            ElseIf ignoreFirst Then
                lvlmsg = "Selected partworth range does not reflect the correct number" _
                + " of levels and the respondent ID column."
                Trace.WriteLine("CNJVPW0710: C: " + CStr(range.Columns.Count) + "<>" + CStr(lc))
                Trace.Flush()
            Else
                lvlmsg = "Selected partworth range does not reflect the correct number of levels."
                Trace.WriteLine("CNJVPW0710: D: " + CStr(range.Columns.Count) + "<>" + CStr(lc))
                Trace.Flush()
            End If
            MsgBox(lvlmsg, MsgBoxStyle.Critical, "Conjoint Analysis")
            Return False
        End If

        ' Only the level headers are compared; the header of the ID column and of the weight
        ' column is not checked.
        For i = 0 To dsgn.getNumAttributes - 1
            For l = 0 To dsgn.getNumLevels(i) - 1
                lvlLabel = CType(range.Cells(1, numcols).Value2, String)
                If lvlLabel <> dsgn.getLevels(i, l) Then
                    MsgBox("Level " & lvlLabel & " does not exist in Attribute " & dsgn.getAttribute(i) & ".", MsgBoxStyle.Critical, "Conjoint Analysis")
                    Return False
                End If
                numcols = numcols + 1
            Next
        Next

        Return True

    End Function

    ''' <summary>
    ''' Expects bundles laid out as columns. Column 1 holds the attribute labels and each later
    ''' column is one bundle; when includeNames is set, row 1 holds the bundle names and the
    ''' attribute rows move down by one. Level indexes are stored as bundles(attribute, bundle) and
    ''' the level text as bundleText(bundle, attribute), so the two arrays are transposed relative
    ''' to each other.
    ''' </summary>
    Protected Shared Function ValidateBundles(ByVal dsgn As StudyDesign, _
                                              ByVal range As Excel.Range, _
                                              ByRef bundles(,) As Integer, _
                                              ByRef bundleText(,) As String, _
                                              ByVal includeNames As Boolean, _
                                              ByRef bundleNames() As String) As Boolean

        ' One bundle per column after the label column: 5 columns give 4 bundles, indexed 0 to 3.
        ' The arrays are resized before any check, so on a False result the caller's arrays come
        ' back resized and only partly filled.
        ReDim bundles(dsgn.getNumAttributes - 1, (range.Columns.Count - 1) - 1)
        ReDim bundleText((range.Columns.Count - 1) - 1, dsgn.getNumAttributes - 1)
        ' bundleNames is sized even when includeNames is False; its entries then stay Nothing.
        ReDim bundleNames((range.Columns.Count - 1) - 1)

        Dim i As Integer
        Dim j As Integer
        Dim attrLabel As String
        For i = 0 To dsgn.getNumAttributes - 1
            If includeNames Then
                attrLabel = CType(range.Cells(i + 2, 1).Value2, String)
            Else
                attrLabel = CType(range.Cells(i + 1, 1).Value2, String)
            End If
            If attrLabel <> dsgn.getAttribute(i) Then
                MsgBox("Attribute " & attrLabel & " does not match study design template.", MsgBoxStyle.Critical, "Conjoint Analysis")
                Return False
            End If
        Next

        Dim idLabel As String
        Dim lvlLabel As String
        Dim lvlIdx As Integer
        For j = 2 To range.Columns.Count
            If includeNames Then
                idLabel = CType(range.Cells(1, j).Value2, String)
                bundleNames(j - 2) = idLabel
            End If
            For i = 0 To dsgn.getNumAttributes - 1
                If includeNames Then
                    lvlLabel = CType(range.Cells(i + 1 + 1, j).Value2, String)
                Else
                    lvlLabel = CType(range.Cells(i + 1, j).Value2, String)
                End If

                ' ValidateLevel's result is compared against hiddenwsNoValue to detect a label
                ' that is not a level of attribute i.
                lvlIdx = dsgn.ValidateLevel(i, lvlLabel)
                If lvlIdx = ConjointUtility.hiddenwsNoValue Then
                    MsgBox("Level " & lvlLabel & " does not exist for attribute " & dsgn.getAttribute(i) & ".", MsgBoxStyle.Critical, "Conjoint Analysis")
                    Return False
                End If
                bundles(i, j - 2) = lvlIdx
                bundleText(j - 2, i) = lvlLabel
            Next
        Next
        Return True

    End Function

    ''' <summary>
    ''' Skips header row 1 and treats each later row as one respondent, with an optional ID in the
    ''' first column and one rating per bundle after it. It rejects a rating that cannot be
    ''' converted or is negative. It also rejects a row whose ratings are all equal, because such a
    ''' row gives no variation to estimate from.
    ''' </summary>
    Protected Shared Function ValidateRatings(ByVal dsgn As StudyDesign, _
                                               ByVal range As Excel.Range, _
                                               ByVal ignoreFirstColumn As Boolean, _
                                               ByRef respIds() As String, _
                                               ByRef ratings(,) As Double) As Boolean


        Dim i As Integer
        Dim j As Integer
        Dim nb As Double
        Dim restrictionsheet As Boolean

        Dim numcols As Integer = range.Columns.Count
        If ignoreFirstColumn Then
            numcols = numcols - 1
        End If

        ' Example: 11 rows and 6 columns with an ID column give ratings(0 To 9, 0 To 4), that is
        ' 10 respondents and 5 bundles.
        ReDim ratings(range.Rows.Count - 1 - 1, numcols - 1)
        ReDim respIds(range.Rows.Count - 1 - 1)

        Dim id As String
        Dim startColOption As Integer = 1
        Dim idCol As Integer = -1
        Dim idLabel As String
        Dim startCol As Integer

        If ignoreFirstColumn Then
            idCol = startColOption
            startColOption = startColOption + 1
        End If

        startCol = startColOption

        For j = 2 To range.Rows.Count
            If idCol <> -1 Then
                idLabel = CType(range.Cells(j, idCol).Value2, String)
                respIds(j - 1 - 1) = idLabel
            End If

            ' The id used in messages is the sheet's own ID when there is one, otherwise the
            ' 1-based respondent number (row minus header).
            If ignoreFirstColumn Then
                id = respIds(j - 1 - 1)
            Else
                id = (j - 1).ToString
            End If

            For i = startCol To range.Columns.Count
                ' A failed conversion stores -1 so that the negative check below reports it. An
                ' empty cell converts to 0 and is accepted.
                Try
                    ratings(j - 1 - 1, i - startCol) = _
                        CType(range.Cells(j, i).Value2, Double)
                Catch
                    ratings(j - 1 - 1, i - startCol) = -1
                End Try

                If ratings(j - 1 - 1, i - startCol) < 0 Then
                    MsgBox("Invalid rating for bundle " & (i - startCol + 1).ToString _
                                                        & " for respondent " & id & ".", _
                                                            MsgBoxStyle.Critical, _
                                                            "Conjoint Analysis")
                    Return False
                End If
            Next

            ' Every rating is compared with the first one. With a single bundle the loop does not
            ' run and restrictionsheet stays True, so that row is rejected too.
            nb = ratings(j - 1 - 1, LBound(ratings, 2))
            restrictionsheet = True
            For i = LBound(ratings, 2) + 1 To UBound(ratings, 2)
                If nb <> ratings(j - 1 - 1, i) Then
                    restrictionsheet = False
                End If
            Next

            If restrictionsheet Then
                MsgBox("The ratings for respondent " & id & " do not allow for proper estimation of Preference Partworths.  " & vbCr & "Please fix and run Estimate Preference Partworths again.", MsgBoxStyle.Critical, "Conjoint Analysis")
                Return False
            End If

        Next

        Return True

    End Function

    ''' <summary>
    ''' Reads one row of market shares into data, skipping a leading cell whose text is "Market
    ''' Share". The values must add up to exactly 100. Example: a label cell plus 3 values gives
    ''' startCol 2 and data(0 To 2).
    ''' </summary>
    Protected Shared Function ValidateAlphaRange(ByVal range As Excel.Range, ByRef data() As Single) As Boolean
        Dim numBundles As Integer = range.Columns.Count
        Dim j As Integer

        Dim startCol As Integer = 1
        If CType(range.Cells(1, 1).Value(), String) = "Market Share" Then
            startCol = startCol + 1
        End If

        Try
            ReDim data(numBundles - startCol)
            Dim total As Double = 0
            Dim temp As Double
            If startCol = numBundles Then
                temp = CType(range.Cells(1, startCol).Value2, Double)
                data(0) = temp
                total = temp
            Else
                For j = startCol To numBundles
                    temp = CType(range.Cells(1, j).Value2, Double)
                    data(j - startCol) = temp
                    total = total + temp
                Next
            End If

            ' The comparison is exact, with no tolerance, so the shares must add to 100 without
            ' any rounding difference.
            If total <> 100 Then
                MsgBox("Market Shares do not total to 100.", MsgBoxStyle.Information, "Conjoint Analysis")
                Return False
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Conjoint Analysis")
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Each row after the header is one respondent. It holds a rank for every level in design
    ''' order, then one importance per attribute, and the importances must total 100. A row of data
    ''' keeps the ranks first and then the importances, and GenerateSelfExplicatedPartWorths relies
    ''' on that order. numAttr holds the number of data rows, not attributes.
    ''' </summary>
    Protected Shared Function ReadSelfExplicated(ByVal dsgn As StudyDesign, _
                                                 ByVal range As Excel.Range, _
                                                 ByVal ignoreFirstColumn As Boolean, _
                                                 ByRef respids() As String, _
                                                 ByRef data(,) As Double) As Boolean

        Dim numAttr As Integer

        Dim j As Integer
        Dim k As Integer
        Dim u As Integer
        Dim t As Integer
        Dim q As Integer

        Dim numcols As Integer = range.Columns.Count
        numAttr = range.Rows.Count - 1
        If ignoreFirstColumn Then
            numcols = numcols - 1
        End If

        ' The row width is the range width minus the ID column. The loops below write total levels
        ' plus the attribute count entries per row, ranks followed by importances.
        ReDim data(numAttr - 1, numcols - 1)
        ReDim respids(numAttr - 1)

        Dim startColOption As Integer = 1
        Dim idCol As Integer = -1
        Dim startCol As Integer

        If ignoreFirstColumn Then
            idCol = startColOption
            startColOption = startColOption + 1
        End If

        startCol = startColOption

        Dim total As Double
        Dim attrlabel As String
        Dim lvlLabel As String
        Dim id As String
        ' u runs over sheet rows 2 to numAttr + 1; u - 2 is the zero-based respondent index used
        ' in data and respids.
        For u = 2 To (numAttr - 1) + 2

            k = startCol
            t = 0

            If idCol <> -1 Then
                id = CType(range.Cells(u, idCol).Value2, String)
                respids(u - 2) = id
            End If

            If ignoreFirstColumn Then
                attrlabel = respids(u - 2)
            Else
                attrlabel = "row " & (u - 1).ToString
            End If

            For q = 0 To dsgn.getNumAttributes - 1
                For j = 0 To dsgn.getNumLevels(q) - 1
                    lvlLabel = CType(range.Cells(u, k).Value2, String)
                    ' Val reads the leading number of the text and gives 0 for blank or
                    ' non-numeric cells, so those are reported as missing rankings.
                    data(u - 2, t) = Val(lvlLabel)
                    If data(u - 2, t) = 0 Then
                        MsgBox("Missing level ranking for Attribute " & dsgn.getAttribute(q) _
                        & " and level " & dsgn.getLevels(q, j) _
                        & " for Respondent " & attrlabel, MsgBoxStyle.Critical, "Conjoint Analysis")
                        Return False
                    End If
                    ' Ranks above the attribute's level count are rejected; for a 3-level
                    ' attribute, 4 fails while 1 to 3 pass.
                    If data(u - 2, t) > dsgn.getNumLevels(q) Then
                        MsgBox("Invalid level ranking for Attribute " & dsgn.getAttribute(q) _
                                        & " and level " & dsgn.getLevels(q, j) _
                                        & " for Respondent " & attrlabel, MsgBoxStyle.Critical, "Conjoint Analysis")
                        Return False
                    End If
                    k = k + 1
                    t = t + 1
                Next
            Next


            ' The importance columns continue from k, straight after the last level column.
            ' Example: 50, 30 and 20 total 100 and are accepted.
            total = 0
            For q = 0 To dsgn.getNumAttributes - 1
                lvlLabel = CType(range.Cells(u, k).Value2, String)
                data(u - 2, t) = Val(lvlLabel)
                total = total + data(u - 2, t)
                k = k + 1
                t = t + 1
            Next

            If total <> 100 Then
                MsgBox("Attributes for Respondent " & attrlabel & " do not add to 100", MsgBoxStyle.Critical, "Conjoint Analysis")
                Return False
            End If

        Next

        Return True

    End Function

    ''' <summary>
    ''' Loads partworths and optional weights with no checks of its own; label and width checks are
    ''' done by ValidatePartworths. Val turns blank or text cells into 0. When there is no weight
    ''' column, every weight is set to 1.
    ''' </summary>
    Protected Shared Sub ReadPartworths(ByVal dsgn As StudyDesign, _
                                        ByVal range As Excel.Range, _
                                        ByRef data(,) As Double, _
                                     ByVal ignoreFirst As Boolean, _
                                     ByVal ignoreLast As Boolean, _
                                     ByRef weights() As Single, _
                                     ByRef respIds() As String)

        Dim i As Integer
        Dim k As Integer
        Dim j As Integer
        Dim q As Integer
        Dim p As Integer

        Dim numcols As Integer = range.Columns.Count
        If ignoreFirst Then
            numcols = numcols - 1
        End If
        If ignoreLast Then
            numcols = numcols - 1
        End If

        ' Header row excluded: rCol starts at sheet row 2 while i indexes the arrays from 0.
        Dim numrows As Integer = range.Rows.Count - 1
        ReDim data(numrows - 1, numcols - 1)
        ReDim weights(numrows - 1)
        ReDim respIds(numrows - 1)

        Dim startColOption As Integer = 1
        Dim idCol As Integer = -1
        Dim rCol As Integer
        Dim startCol As Integer
        Dim idLabel As String
        If ignoreFirst Then
            idCol = startColOption
            startColOption = startColOption + 1
        End If

        startCol = startColOption
        rCol = 2

        For i = 0 To numrows - 1
            k = startCol
            j = 0
            If idCol <> -1 Then
                idLabel = CType(range.Cells(rCol, idCol).Value2, String)
                respIds(i) = idLabel
            End If

            For q = 0 To dsgn.getNumAttributes - 1
                For p = 0 To dsgn.getNumLevels(q) - 1
                    idLabel = CType(range.Cells(rCol, k).Value2, String)
                    data(i, j) = Val(idLabel)
                    k = k + 1
                    j = j + 1
                Next
            Next

            ' The weight is read from the column directly after the last level column.
            If ignoreLast Then
                idLabel = CType(range.Cells(rCol, k).Value2, String)
                weights(i) = Val(idLabel)
            Else
                weights(i) = 1
            End If

            rCol = rCol + 1
        Next

    End Sub

    ''' <summary>
    ''' Turns each respondent's level ranks into partworths with (L - rank) / (L - 1) * importance,
    ''' where L is the attribute's level count. Rank 1 gets the full importance and rank L gets 0.
    ''' Example: L = 3 and importance 40 give 40 for rank 1, 20 for rank 2 and 0 for rank 3.
    ''' </summary>
    Public Shared Sub GenerateSelfExplicatedPartWorths(ByVal dsgn As StudyDesign, ByVal selfExp(,) As Double, ByRef partWorths(,) As Double)

        Dim i, j, k As Integer
        Dim totallevels As Integer = 0
        For k = 0 To dsgn.getNumAttributes - 1
            totallevels = totallevels + dsgn.getNumLevels(k)
        Next

        ' One output row per selfExp row and one column per level, in the same order as the rank
        ' columns.
        ReDim partWorths(UBound(selfExp, 1), totallevels - 1)
        Dim lvlidx As Integer

        For i = 0 To UBound(selfExp, 1)
            lvlidx = 0
            For k = 0 To dsgn.getNumAttributes - 1
                For j = 0 To dsgn.getNumLevels(k) - 1
                    ' selfExp(i, k + totallevels) picks attribute k's importance, which is stored
                    ' after all the level ranks. lvlidx walks the rank columns and the output
                    ' columns together.
                    partWorths(i, lvlidx) = (dsgn.getNumLevels(k) - selfExp(i, lvlidx)) _
                        / (dsgn.getNumLevels(k) - 1) * selfExp(i, k + totallevels)
                    lvlidx = lvlidx + 1
                Next
            Next
        Next

    End Sub

#End Region


End Class
