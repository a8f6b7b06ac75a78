' Runs external design, utility and market-share routines, moving data in and out through
' temporary files, and stores labelled values on a hidden worksheet. A design is built from
' worksheet ranges, then goes to RunConj32 for profile bundles and to RunUtil for per-respondent
' part worths. RunMktShr takes those part worths to score existing, given or generated products.
' Each runner writes its inputs to temporary files, makes the call, checks the returned error
' code, and parses the output file into the ByRef array. The hidden-sheet helpers keep label/value
' pairs in columns A and B, one label per row.
Imports System.IO

Partial Public Class ConjointUtility

#Region " Copy ranges to study designs"

    ''' <summary>
    ''' The range's first column holds one attribute name per row, and the remaining columns hold
    ''' that attribute's levels. For a 3x4 range this adds 3 attributes and offers 3 level cells to
    ''' each. Any rejection shows the design's diagnostic and returns False, and anything added
    ''' before that stays in the design.
    ''' </summary>
    Public Shared Function CopyFromRangeToStudyDesign(ByRef studydesign As StudyDesign, ByVal range As Microsoft.Office.Interop.Excel.Range, ByVal useOrdering As Boolean) As Boolean
        Dim i As Integer
        Dim j As Integer
        Dim str As String

        If range Is Nothing Then Throw New ArgumentNullException("range")
        If studydesign Is Nothing Then Throw New ArgumentNullException("studydesign")

        For i = 1 To range.Rows.Count
            str = CStr(CType(range.Item(i, 1), Microsoft.Office.Interop.Excel.Range).Value)
            If Not studydesign.AddAttribute(str, 0) Then ' add attr header
                MsgBox(studydesign.getDiag)
                Return False
            End If
        Next

        ' Level rows are matched to attributes by index (row i goes to attribute i-1). Every
        ' remaining column is passed to AddLevel, blank cells included.
        For i = 1 To studydesign.getNumAttributes
            For j = 1 To range.Columns.Count - 1
                str = CStr(CType(range.Item(i, 1 + j), Microsoft.Office.Interop.Excel.Range).Value)
                If Not studydesign.AddLevel(i - 1, str) Then ' add attr level
                    MsgBox(studydesign.getDiag())
                    Return False
                End If
            Next
        Next
        CopyFromRangeToStudyDesign = True
    End Function

    ''' <summary>
    ''' The range needs exactly one row per attribute. Each trimmed cell is compared
    ''' case-insensitively, in the invariant culture, with the three ordering constants. An unknown
    ''' word stops the loop with a message, and orderings already set for earlier rows are kept.
    ''' </summary>
    Public Shared Function CopyFromRangeToStudyDesignOrdering(ByRef res As StudyDesign, ByVal range As Microsoft.Office.Interop.Excel.Range) As Boolean

        If range.Rows.Count <> res.getNumAttributes Then
            MsgBox("Incorrect number of ordering rows")
            CopyFromRangeToStudyDesignOrdering = False
            Exit Function
        End If

        Dim i As Integer
        For i = 1 To res.getNumAttributes
            Dim s As String = CType(CType(range.Item(i, 1), Microsoft.Office.Interop.Excel.Range).Value, String)
            s = Trim(s)
            If String.Compare(s, cstrUnordered, True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then
                res.setOrdering(i - 1, StudyDesign.ORD.NONE)
            ElseIf String.Compare(s, cstrIncreasing, True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then
                res.setOrdering(i - 1, StudyDesign.ORD.INCREASING)
            ElseIf String.Compare(s, cstrDecreasing, True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then
                res.setOrdering(i - 1, StudyDesign.ORD.DECREASING)
            Else
                MsgBox("'" & s & "' is an invalid ordering.  Ordering must be '" & cstrUnordered & "', '" & cstrIncreasing & "', or '" & cstrDecreasing & "'.")
                CopyFromRangeToStudyDesignOrdering = False
                Exit Function
            End If
        Next
        CopyFromRangeToStudyDesignOrdering = True
    End Function

#End Region

#Region " Run conj 32 and util "


    ''' <summary>
    ''' The design's Conj32 lines are written to one temp file and design is called with it. Each
    ''' output line of level indexes becomes a row of bundles holding the matching level labels.
    ''' </summary>
    Public Shared Function RunConj32(ByVal dsgn As StudyDesign, ByRef bundles As String(,)) As Boolean

        Dim ierr As Long
        Dim intNumStr, intNumAttrs As Integer
        Dim line As String
        Dim i As Integer
        Dim io As IO.StreamReader
        Dim iou As IO.StreamWriter
        Dim lsout As ArrayList


        ' All temp files are registered in a collection with KeepFiles off, so they are tracked
        ' for removal rather than kept.
        Dim tfc As New CodeDom.Compiler.TempFileCollection
        tfc.KeepFiles = False
        Dim tmpForInput, tmpArrMn, tmpConjPre, tmpDiagFile As String

        tmpForInput = Path.GetTempFileName()
        tmpArrMn = Path.GetTempFileName()
        tmpConjPre = Path.GetTempFileName()
        tmpDiagFile = Path.GetTempFileName()

        tfc.AddFile(tmpForInput, False)
        tfc.AddFile(tmpArrMn, False)
        tfc.AddFile(tmpConjPre, False)
        tfc.AddFile(tmpDiagFile, False)

        lsout = dsgn.OutputForConj32
        ' The design text goes into the third file argument passed to design, and the result is
        ' read back from the second.
        iou = File.AppendText(tmpConjPre)
        For i = 0 To lsout.Count - 1
            iou.WriteLine(CStr(lsout(i)))
        Next
        iou.Flush()
        iou.Close()

        intNumStr = 12
        intNumAttrs = 83
        Try
            Call design(ierr, tmpForInput, tmpArrMn, tmpConjPre, tmpDiagFile, Nothing, intNumStr, intNumAttrs)
        Catch e As Exception
            MsgBox(e.Message(), MsgBoxStyle.OkOnly, "Error executing Conj32")
            Return False
        End Try


        ' A nonzero error code from the routine is shown as a bare number and the run counts as
        ' failed.
        If ierr <> 0 Then
            MsgBox(ierr.ToString())
            Return False
        End If

        io = File.OpenText(tmpArrMn)
        Dim ls As New ArrayList
        line = io.ReadLine()
        ' VB treats Nothing and "" as equal here, so reading stops at end of file or at the first
        ' blank line.
        While (line <> Nothing)
            ls.Add(line)
            line = io.ReadLine()
        End While
        io.Close()


        ' The array has one row per output line and one column per attribute. Column j of a line
        ' is an index into attribute j's levels.
        ReDim bundles(ls.Count - 1, dsgn.getNumAttributes - 1)
        Dim j As Integer
        Dim sArr As String()
        Dim intVal As Integer
        For i = 0 To ls.Count - 1
            sArr = CType(ls(i).Trim.Split(" "), String())
            For j = sArr.GetLowerBound(0) To sArr.GetUpperBound(0)
                ' The token is converted implicitly to Integer, and getLevels turns that index
                ' into the level text.
                intVal = sArr(j)
                bundles(i, j) = dsgn.getLevels(j, intVal)
            Next
        Next

        Return True
    End Function

    ''' <summary>
    ''' Gets part worths for each respondent by calling utility once per row of ratings. partWorths
    ''' has one row per respondent and one column per level across all attributes, so 3 attributes
    ''' with 2, 3 and 4 levels give 9 columns.
    ''' </summary>
    Public Shared Function RunUtil(ByVal dsgn As StudyDesign, ByVal bundles As Integer(,), ByVal ratings As Double(,), ByRef partWorths As Double(,)) As Boolean
        Dim ierr As Integer
        Dim intNumPartworths As Integer
        Dim intNumStr As Integer
        Dim io, ioArrmn As IO.StreamWriter
        Dim ioWeights As IO.StreamReader
        Dim nAttr, nPartworths As Integer
        Dim lsout As ArrayList
        intNumPartworths = 0
        For nAttr = 0 To dsgn.getNumAttributes - 1
            intNumPartworths = intNumPartworths + dsgn.getNumLevels(nAttr)
        Next
        Dim i, nRespts, nWrds As Integer
        Dim strFR As String
        ReDim partWorths(UBound(ratings, 1), intNumPartworths - 1)


        Dim tfc As New CodeDom.Compiler.TempFileCollection
        tfc.KeepFiles = False
        Dim tmpForInput, tmpArrMn, tmpConjPre, tmpDiagFile, tmpWeights As String

        tmpForInput = Path.GetTempFileName()
        tmpArrMn = Path.GetTempFileName()
        tmpConjPre = Path.GetTempFileName()
        tmpWeights = Path.GetTempFileName()
        tmpDiagFile = Path.GetTempFileName()

        tfc.AddFile(tmpForInput, False)
        tfc.AddFile(tmpArrMn, False)
        tfc.AddFile(tmpConjPre, False)
        tfc.AddFile(tmpWeights, False)
        tfc.AddFile(tmpDiagFile, False)

        ' Unlike RunConj32, the design text goes into the second file argument here, and the
        ' bundles go into the first.
        lsout = dsgn.OutputForConj32
        ioArrmn = File.AppendText(tmpArrMn)
        For i = 0 To lsout.Count - 1
            ioArrmn.WriteLine(CStr(lsout(i)))
        Next
        ioArrmn.Flush()
        ioArrmn.Close()

        io = File.AppendText(tmpForInput)


        ' Each column of bundles is one profile, written as a single space-separated line of its
        ' dimension-1 values.
        For nRespts = 0 To UBound(bundles, 2)
            strFR = ""
            For nAttr = 0 To UBound(bundles, 1)
                strFR = strFR & bundles(nAttr, nRespts).ToString & " "
            Next
            io.WriteLine(strFR)
        Next

        io.Flush()
        io.Close()

        ' CreateText overwrites the ratings file for each respondent, so utility only sees the
        ' current row's ratings, one value per line.
        For nRespts = 0 To UBound(ratings, 1)
            io = File.CreateText(tmpConjPre)
            For nWrds = 0 To UBound(ratings, 2)
                io.WriteLine(ratings(nRespts, nWrds).ToString)
            Next
            io.Flush()
            io.Close()

            Try
                intNumStr = 2
                Call utility(ierr, tmpForInput, tmpArrMn, tmpConjPre, tmpDiagFile, tmpWeights, intNumStr)
            Catch e As Exception
                MsgBox(e.Message(), MsgBoxStyle.OkOnly, "Error executing Util")
                Return False
            End Try

            If ierr <> 0 Then
                MsgBox(ierr.ToString())
                Return False
            End If

            ' The weights file starts with a status line that must read as zero, then one line per
            ' attribute that is skipped. After that comes one part worth per line, in the same
            ' order as the level columns.
            ioWeights = File.OpenText(tmpWeights)
            strFR = ioWeights.ReadLine()

            If Val(strFR) <> 0 Then
                MsgBox("Util Error " & ierr.ToString())
                ioWeights.Close()
                Return False
            End If

            For nAttr = 0 To dsgn.getNumAttributes - 1
                strFR = ioWeights.ReadLine()
            Next

            For nPartworths = 0 To intNumPartworths - 1
                strFR = ioWeights.ReadLine()
                partWorths(nRespts, nPartworths) = Val(strFR)
            Next
            ioWeights.Close()

        Next

        Return True
    End Function

#End Region

    ''' <summary>
    ''' Scores products with a MktShr instance. It writes the design, the new and existing products
    ''' and a part-worth matrix to temp files, runs it, then fills Results. In generation mode,
    ''' ReadFullOptim parses the output and may set hasNewProds and newProds.
    ''' </summary>
    Public Shared Function RunMktShr(ByVal dsgn As StudyDesign, ByVal ityp As MktShr.ITYP, ByVal iprf As MktShr.IPRF, _
                                      ByVal partWorths As Double(,), ByVal weights As Single(), ByRef hasNewProds As Boolean, _
                                      ByVal genNewProds As Boolean, ByVal maxGenNewProds As Integer, ByRef optimizeFactor As Boolean, ByRef newProds As Integer(,), ByVal existingProds As Integer(,), _
                                      ByVal hasMarketShares As Boolean, ByVal marketShares As Single(), ByRef Results As Double(,)) As Boolean
        Dim j, i As Integer

        Dim outputFile As IO.StreamWriter
        Dim k As Integer
        Dim f As IO.StreamReader
        Dim j0 As Integer

        Dim mrkt As MktShr


        Dim tfc As New CodeDom.Compiler.TempFileCollection
        tfc.KeepFiles = False
        Dim tmpForInput, tmpArrMn, tmpNew, tmpExisting, tmpDiagOut As String

        tmpForInput = Path.GetTempFileName()
        tmpArrMn = Path.GetTempFileName()
        tmpNew = Path.GetTempFileName()
        tmpExisting = Path.GetTempFileName()
        tmpDiagOut = Path.GetTempFileName()

        tfc.AddFile(tmpForInput, False)
        tfc.AddFile(tmpArrMn, False)
        tfc.AddFile(tmpNew, False)
        tfc.AddFile(tmpExisting, False)
        tfc.AddFile(tmpDiagOut, False)

        mrkt = New MktShr

        mrkt.setDesign(dsgn)
        mrkt.writeDesign(tmpForInput)

        outputFile = File.AppendText(tmpNew)
        Dim line As String
        ' Given new products are written one column per line. Otherwise, if generation is
        ' requested, GenAllProfiles fills the file. If neither applies, the file is left empty.
        If hasNewProds Then
            Dim nCols As Integer = UBound(newProds, 2)
            Dim nRows As Integer = UBound(newProds, 1)
            For j = 0 To nCols
                line = ""
                For i = 0 To nRows
                    line = line & newProds(i, j).ToString & " "
                Next
                outputFile.WriteLine(line)
            Next
        ElseIf genNewProds Then
            GenAllProfiles(outputFile, dsgn, existingProds)
        End If
        outputFile.Flush()
        outputFile.Close()


        outputFile = File.AppendText(tmpExisting)

        For j = 0 To UBound(existingProds, 2)
            line = ""
            For i = 0 To UBound(existingProds, 1)
                line = line & existingProds(i, j).ToString & " "
            Next
            ' Shares are treated as percentages and written as fractions, so 25 is written as 0.25
            ' after the product's levels.
            If hasMarketShares Then
                line = line & (marketShares(j) / 100.0).ToString
            End If
            outputFile.WriteLine(line)
        Next

        outputFile.Flush()
        outputFile.Close()



        ' Matrix file layout: a title line, then a "rows cols" line, then one line per respondent.
        ' After those come every level label by attribute, then one "Respondent n" label per row.
        outputFile = File.AppendText(tmpArrMn)

        outputFile.WriteLine("Conjoint Matrix for Dolphin")
        outputFile.WriteLine((UBound(partWorths, 1) + 1).ToString & " " & (UBound(partWorths, 2) + 1).ToString)
        For i = 0 To UBound(partWorths, 1)
            line = ""
            For j = 0 To UBound(partWorths, 2)
                line = line & partWorths(i, j).ToString & " "
            Next
            outputFile.WriteLine(line)
        Next
        For j = 0 To dsgn.getNumAttributes - 1
            For j0 = 0 To dsgn.getNumLevels(j) - 1
                outputFile.WriteLine(dsgn.getLevels(j, j0))
            Next
        Next

        For i = 0 To UBound(partWorths, 1)
            outputFile.WriteLine("Respondent " & i.ToString)
        Next

        outputFile.Flush()
        outputFile.Close()

        ' The temp file paths and the in-memory weights and part worths must all be set before
        ' rawRunMktShr is called.
        With mrkt
            .setITyp(ityp)
            .setExistingProducts(tmpExisting)
            .setNewProducts(tmpNew)
            .setDesignFile(tmpForInput)
            .setPartworthsFile(tmpArrMn)
            .setOutput(tmpDiagOut)
            .setWeights(weights)
            .setPartworths(partWorths)
        End With

        Dim res As Boolean
        res = mrkt.rawRunMktShr
        If res Then
            Dim lsout As ArrayList
            Dim k0 As Integer
            Dim lnarr As String()
            Dim sales, price As Double
            Dim k1 As Integer
            Dim v As Double

            If genNewProds Then
                If ConjointUtility.ReadFullOptim(iprf, tmpNew, tmpDiagOut, maxGenNewProds, dsgn, existingProds, newProds, optimizeFactor, Results) Then
                    hasNewProds = True
                End If
            Else

                f = File.OpenText(tmpDiagOut)

                lsout = New ArrayList
                line = f.ReadLine()

                While line <> Nothing
                    lsout.Add(line)
                    line = f.ReadLine
                End While
                f.Close()

                ' For revenue, two extra columns are reserved after one column per existing
                ' product plus one. With 3 existing products, columns 0 to 3 hold parsed values,
                ' column 4 the price and column 5 the revenue.
                If iprf = MktShr.IPRF.REVENUE Then
                    ReDim Results(lsout.Count - 1, UBound(existingProds, 2) + 3)
                Else
                    ReDim Results(lsout.Count - 1, UBound(existingProds, 2) + 1)
                End If

                ' Tokens from the output line are split on single spaces and the empty ones are
                ' dropped, so runs of spaces do not shift columns. Each remaining token is
                ' converted implicitly to Double.
                For i = 0 To lsout.Count - 1
                    lnarr = CType(lsout(i).Trim.Split(" "), String())
                    k = 0
                    For k0 = lnarr.GetLowerBound(0) To lnarr.GetUpperBound(0)
                        If lnarr(k0) = "" Then
                            ' skip
                        Else
                            Results(i, k) = lnarr(k0)
                            k = k + 1
                        End If
                    Next

                    ' Revenue is column 0 of the row, taken as sales, times the package revenue
                    ' the design computes for new product i.
                    If iprf = MktShr.IPRF.REVENUE And Not newProds Is Nothing Then
                        k1 = UBound(Results, 2) - 1
                        sales = Results(i, 0)
                        price = dsgn.CalculatePackageRevenue(newProds, i)
                        v = sales * price

                        Results(i, k1) = price
                        Results(i, k1 + 1) = v

                    End If
                Next
            End If

        Else
            Return False
        End If


        Return True

    End Function


#Region " Find row and column in hidden sheet "

    ''' <summary>
    ''' Scans column A from row 1 and returns the row holding the label. If a blank cell comes
    ''' first, the label is written there and that row is returned, so a repeat call finds the same
    ''' row. Any interop exception returns -1.
    ''' </summary>
    Protected Shared Function FindRowInHiddenSheet(ByVal ws As Microsoft.Office.Interop.Excel.Worksheet, ByVal label As String) As Integer


        Dim i As Integer = 1
        Dim cell As Object

        While True
            Try
                cell = ws.Range("A" & i.ToString())
                If cell.Value = label Then
                    Return i
                ElseIf cell.Value = "" Then
                    cell.Value = label
                    Return i
                End If
                i = i + 1
            Catch
                Return -1
            End Try
        End While

        Return -1

    End Function

    ''' <summary>
    ''' Read-only version of FindRowInHiddenSheet. A blank cell before a match returns -1 and
    ''' nothing is written.
    ''' </summary>
    Protected Shared Function FindLabelInHiddenSheet(ByVal ws As Microsoft.Office.Interop.Excel.Worksheet, ByVal label As String) As Integer


        Dim i As Integer = 1
        Dim cell As Object

        While True
            Try
                cell = ws.Range("A" & i.ToString())
                If cell.Value = label Then
                    Return i
                ElseIf cell.Value = "" Then
                    Return -1
                End If
                i = i + 1
            Catch
                Return -1
            End Try
        End While

        Return -1

    End Function


    ''' <summary>
    ''' Column letters: 1 gives A, 26 gives Z, 27 gives AA and 28 gives AB.
    ''' </summary>
    Public Shared Function ColNumToChar(ByVal colNum As Integer) As String
        ' Uses 1-based letters, so colNum-1 is split into a quotient and a remainder. For 53 that
        ' gives (52\26)=2, which is B, and 52 Mod 26 + 1 = 1, which is A, so the result is BA. For
        ' 703 the quotient 27 recurses to AA, giving AAA.
        If colNum > 26 Then Return ColNumToChar((colNum - 1) \ 26) & ColNumToChar((colNum - 1) Mod 26 + 1)
        Return ChrW(AscW("A"c) + colNum - 1)
    End Function

#End Region


    ''' <summary>
    ''' Stores the range's absolute address as text in column B of the label's row, creating the
    ''' sheet and the row if needed. A range starting at C2 with 3 columns and 4 rows is stored as
    ''' $C$2:$E$5.
    ''' </summary>
    Public Shared Sub WriteRangeToHiddenSheet(ByVal wb As Microsoft.Office.Interop.Excel.Workbook, ByVal label As String, ByVal range As Microsoft.Office.Interop.Excel.Range)

        CreateHiddenSheetIfNotExist(wb, HiddenSheetName)

        Dim nsheets As Integer = wb.Sheets.Count
        Dim sheetIdx As Integer
        For sheetIdx = 1 To nsheets
            If wb.Sheets(sheetIdx).Name = HiddenSheetName Then
                Dim rowIdx As Integer
                rowIdx = FindRowInHiddenSheet(wb.Sheets(sheetIdx), label)
                If rowIdx > -1 Then
                    Dim hiddenRange As Microsoft.Office.Interop.Excel.Range
                    hiddenRange = wb.Sheets(sheetIdx).Range("B" & rowIdx.ToString())

                    ' $A$1:$B4
                    hiddenRange.Value2 = "$" & ConjointUtility.ColNumToChar(range.Column) & "$" & range.Row.ToString() & ":$" & ConjointUtility.ColNumToChar(range.Column + range.Columns.Count - 1) & "$" & (range.Row + range.Rows.Count - 1).ToString()
                End If

            End If
        Next

    End Sub

    ''' <summary>
    ''' Same sheet and row lookup as WriteRangeToHiddenSheet, but the Double is stored as its
    ''' ToString text in column B.
    ''' </summary>
    Public Shared Sub WriteDoubleToHiddenSheet(ByVal wb As Microsoft.Office.Interop.Excel.Workbook, ByVal label As String, ByVal value As Double)

        CreateHiddenSheetIfNotExist(wb, HiddenSheetName)

        Dim nsheets As Integer = wb.Sheets.Count
        Dim sheetIdx As Integer
        For sheetIdx = 1 To nsheets
            If wb.Sheets(sheetIdx).Name = HiddenSheetName Then
                Dim rowIdx As Integer
                rowIdx = FindRowInHiddenSheet(wb.Sheets(sheetIdx), label)
                If rowIdx > -1 Then
                    Dim hiddenRange As Microsoft.Office.Interop.Excel.Range
                    hiddenRange = wb.Sheets(sheetIdx).Range("B" & rowIdx.ToString())
                    hiddenRange.Value2 = value.ToString
                End If

            End If
        Next


    End Sub

    ''' <summary>
    ''' Integer counterpart of WriteDoubleToHiddenSheet, storing the value's text in column B.
    ''' </summary>
    Public Shared Sub WriteNumberToHiddenSheet(ByVal wb As Microsoft.Office.Interop.Excel.Workbook, ByVal label As String, ByVal value As Integer)
        CreateHiddenSheetIfNotExist(wb, HiddenSheetName)

        Dim nsheets As Integer = wb.Sheets.Count
        Dim sheetIdx As Integer
        For sheetIdx = 1 To nsheets
            If wb.Sheets(sheetIdx).Name = HiddenSheetName Then
                Dim rowIdx As Integer
                rowIdx = FindRowInHiddenSheet(wb.Sheets(sheetIdx), label)
                If rowIdx > -1 Then
                    Dim hiddenRange As Microsoft.Office.Interop.Excel.Range
                    hiddenRange = wb.Sheets(sheetIdx).Range("B" & rowIdx.ToString())
                    hiddenRange.Value2 = value.ToString
                End If

            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns as soon as a sheet with this name exists. Otherwise it adds one, names it and sets
    ''' it to hidden.
    ''' </summary>
    Private Shared Sub CreateHiddenSheetIfNotExist(ByVal wb As Microsoft.Office.Interop.Excel.Workbook, ByVal sheetName As String)
        Dim nsheets As Integer = wb.Sheets.Count
        Dim sheetIdx As Integer

        For sheetIdx = 1 To nsheets
            If wb.Sheets(sheetIdx).Name = sheetName Then Exit Sub
        Next

        Dim s As Object
        s = wb.Sheets.Add()
        s.Name = sheetName
        s.Visible = Microsoft.Office.Interop.Excel.XlSheetVisibility.xlSheetHidden
    End Sub

    ''' <summary>
    ''' Returns column B's value for the label as a string. It returns Nothing when the sheet or
    ''' label is missing or the read throws. Unlike the writers, it never creates the sheet or the
    ''' row.
    ''' </summary>
    Public Shared Function ReadRangeFromHiddenSheet(ByVal wb As Microsoft.Office.Interop.Excel.Workbook, ByVal label As String) As String
        Dim prevSheet As Object = wb.ActiveSheet
        Dim nsheets As Integer = wb.Sheets.Count
        Dim sheetIdx As Integer

        For sheetIdx = 1 To nsheets
            If wb.Sheets(sheetIdx).Name = HiddenSheetName Then
                Dim rowIdx As Integer
                rowIdx = FindLabelInHiddenSheet(wb.Sheets(sheetIdx), label)
                If rowIdx > -1 Then
                    Dim hiddenRange As Microsoft.Office.Interop.Excel.Range
                    Try
                        hiddenRange = wb.Sheets(sheetIdx).Range("B" & rowIdx.ToString())
                        Return CType(hiddenRange.Value, String)
                    Catch
                        Return Nothing
                    End Try
                End If
            End If
        Next

        Return Nothing
    End Function


End Class
