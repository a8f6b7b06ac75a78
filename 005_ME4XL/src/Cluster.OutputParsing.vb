' Moves cluster-analysis results between text output files and Excel worksheets, driving Excel
' through late-bound objects. Two readers parse list files: one finds the classification block
' after a "$$$$$" marker and fills the total and cproj matrices and their sizes, and the other
' fills caller-sized cluster membership and optional dendrogram arrays. CreateClassifySheet writes
' the same total and cproj matrices back out as two bordered grids. The diagnostic reader copies a
' file into a new sheet and splits it into columns. Every reader uses file number 1 and closes it
' first and last, so these calls must not overlap.
Option Strict Off
Option Explicit On
Partial Public Class Cluster

    ''' <summary>
    ''' Writes total (ng by num) and cproj (m by num) as two grids stacked on one sheet, both
    ''' starting in column B, with each row's label in column B and the values from column C onward;
    ''' offset shifts both grids down, and the second grid starts ng rows lower still.
    ''' </summary>
    Public Sub CreateClassifySheet(ByRef applicationObject As Object, ByRef wb As Object, ByRef wks As Object, _
                                                  ByVal ng As Integer, ByVal num As Integer, ByVal m As Integer, _
                                                  ByRef total(,) As Double, ByRef cproj(,) As Double, ByRef RowLabels() As String, _
                                                  ByVal offset As Integer, ByVal SetDefault As Boolean)

        Dim xlBorderCollection As Object
        Dim i As Integer, j As Integer

        ' First grid: the "Function n" headers go in row 3+offset and segment rows start at
        ' 4+offset.
        Utils.FormatGrid(wks, offset, 2, ng, num, "Classification Weights", _
                        "Classification weights are the sum of each segment's projection on each discriminant function.", 1, _
                        "Discriminant Functions", "Clusters")
        wks.Cells(offset + 2, 2).Value = "This matrix was used internally, and will be required to run further discriminant analysis (i.e., classification) on external data."

        For i = 0 To ng - 1
            wks.Cells(4 + offset + i, 2).Value = "Segment " & CStr(i + 1)
            For j = 0 To num - 1
                wks.Cells(4 + offset + i, 3 + j).Value = total(i, j)
            Next
        Next

        ' The border covers the header row plus ng data rows; for offset=0, ng=3, num=2 it spans
        ' B3:D6.
        xlBorderCollection = wks.Range(wks.Cells(3 + offset, 2), _
                                      wks.Cells(3 + offset + ng, _
                                      2 + num))
        xlBorderCollection.BorderAround(Microsoft.Office.Interop.Excel.XlLineStyle.xlDash, Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium)

        ' The bordered range is passed on only when SetDefault is True, which is why it is built
        ' even when no default is set.
        If SetDefault = True Then
            SetDefaultTotalsRange(wb, xlBorderCollection)
        End If

        Utils.FormatGrid(wks, 6 + offset + ng, 2, m, num, "Classification Coefficients", _
                        "Coefficients are from each variable in the discrimination function.", 1, "Functions", "Discriminant Variables")
        wks.Cells(offset + ng + 8, 2).Value = "This matrix was used internally, and will be required to run further discriminant analysis (i.e., classification) on external data."

        For i = 0 To m - 1
            ' RowLabels is read from index 1, so its entry 0 is never written and it needs at
            ' least m+1 entries.
            wks.Cells(colorIndexGreen + offset + ng + i, 2).Value = RowLabels(i + 1)
            For j = 0 To num - 1
                wks.Cells(colorIndexGreen + offset + ng + i, 3 + j).Value = cproj(i, j)
            Next
        Next

        ' Second grid: the border starts at the header row 9+offset+ng and covers m further rows.
        xlBorderCollection = wks.Range(wks.Cells(9 + offset + ng, 2), _
                                       wks.Cells(9 + offset + ng + m, _
                                       2 + num))
        xlBorderCollection.BorderAround(Microsoft.Office.Interop.Excel.XlLineStyle.xlDash, Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium)

        If SetDefault = True Then
            SetDefaultCProjRange(wb, xlBorderCollection)
        End If

        ' Headers for both grids are written last, in one loop, since both use the same num
        ' function columns.
        For i = 0 To num - 1
            wks.Cells(3 + offset, 3 + i).value = "Function " & CStr(i + 1)
            wks.Cells(9 + offset + ng, 3 + i).value = "Function " & CStr(i + 1)
        Next
    End Sub

    ''' <summary>
    ''' Reads the classification block from a list file, sets ng, num and m from its header line and
    ''' re-dimensions total and cproj to match; when no block is found the ByRef arguments keep
    ''' whatever the caller passed.
    ''' </summary>
    Public Sub GetClassifyDataFromList(ByRef applicationObject As Object, ByVal theListFile As String, _
                                        ByRef ng As Integer, ByRef num As Integer, ByRef m As Integer, _
                                        ByRef total(,) As Double, ByRef cproj(,) As Double)
        Dim szName As String, szString As String
        Dim i As Integer, j As Integer

        Trace.WriteLine("CLUST-GCDFL00100: " & theListFile)
        Trace.Flush()
        ' File number 1 is shared with the other readers, so any handle left open on it is closed
        ' before reopening.
        FileClose(1)
        FileOpen(1, theListFile, OpenMode.Input, OpenAccess.Read)

        Try
            szString = LineInput(1)
            ' Skips lines up to the "$$$$$" marker; if the marker is the last line, EOF is already
            ' True and nothing is parsed.
            Do Until EOF(1) Or szString = "$$$$$"
                szString = LineInput(1) ' Need to read trailing line
            Loop

            If EOF(1) = False Then
                Trace.WriteLine("            Found parameters")
                Trace.Flush()
                ' next line is num_skus num_cols num_rows
                szString = LineInput(1)

                ' get these values and bump past them
                szString = szString.Trim
                ' Substring from IndexOf(" ") keeps the leading space, hence the Trim before each
                ' token; the header "4 2 5" gives ng=4, num=2, m=5.
                szName = szString.Substring(0, szString.IndexOf(" "))
                szString = szString.Substring(szString.IndexOf(" "))
                ng = CInt(szName)  ' number of skus

                szString = szString.Trim
                szName = szString.Substring(0, szString.IndexOf(" "))
                szString = szString.Substring(szString.IndexOf(" "))
                num = CInt(szName)  ' number of columns

                ' and now the number of rows is at the end
                szString = szString.Trim
                m = CInt(szString)  ' number of rows

                Trace.WriteLine("             total(" & CStr(ng) & "," & CStr(num))
                Trace.WriteLine("             cproj(" & CStr(m) & "," & CStr(num))
                Trace.Flush()
                ReDim total(ng - 1, num - 1)
                ReDim cproj(m - 1, num - 1)

                ' load the total matrix
                For i = 0 To ng - 1 ' loop over skus
                    szString = LineInput(1)
                    szString = szString.Trim
                    ' A bad or short row is logged and left partly filled, with the rest of it
                    ' staying 0 from ReDim, and reading goes on with the next line.
                    Try
                        ' The first num-1 values are split at spaces and the remainder is parsed
                        ' as the last value; with num=1 the whole line is one value.
                        For j = 0 To num - 2 ' read row values until missing value
                            szName = szString.Substring(0, szString.IndexOf(" "))
                            szString = szString.Substring(szString.IndexOf(" ")).Trim
                            total(i, j) = CDbl(szName.Trim)
                        Next
                        total(i, num - 1) = CDbl(szString.Trim)
                    Catch e As Exception
                        Trace.WriteLine("    Ran out of data, j=" & j)
                        Trace.Flush()
                    End Try
                Next
                Trace.WriteLine("             read total")
                Trace.Flush()

                ' load the cproj matrix
                For i = 0 To m - 1 ' loop over factors
                    ' Unlike total, a bad cproj row is not caught here, so it stops parsing and
                    ' falls to the outer handler.
                    szString = LineInput(1)
                    szString = szString.Trim
                    For j = 0 To num - 2 ' read row values until missing value
                        szName = szString.Substring(0, szString.IndexOf(" "))
                        szString = szString.Substring(szString.IndexOf(" ")).Trim
                        cproj(i, j) = CDbl(szName.Trim)
                    Next
                    cproj(i, num - 1) = CDbl(szString.Trim)
                Next
                Trace.WriteLine("             read cproj")
                Trace.Flush()
            End If

        Catch e As Exception
            Trace.WriteLine("    Failed to parse Cluster main output for Classify " & Now.ToString("H:mm:ss:ffff"))
            Trace.WriteLine(e.ToString)
            Trace.Flush()
        End Try
        FileClose(1)

    End Sub

    ''' <summary>
    ''' Fills arrays the caller must already size to nClusters; any failure is only logged, leaving
    ''' the arrays partly filled.
    ''' </summary>
    Public Sub GetClusterDataFromList(ByRef applicationObject As Object, _
                                        ByVal theListFile As String, _
                                        ByVal nClusters As Integer, _
                                        ByRef clustIndex() As Integer, _
                                        ByRef clustUnit() As Integer, _
                                        ByRef clustDist() As Double, _
                                        ByRef clustMembership() As String, _
                                        ByRef bDendogram As Boolean)
        Dim szName As String
        Dim i As Integer

        FileClose(1)
        FileOpen(1, theListFile, OpenMode.Input, OpenAccess.Read)

        Try
            ' the first line is name of algorithm used. Abandon it
            szName = LineInput(1)
            For i = 0 To nClusters - 1
                ' next line holds the members of one cluster
                szName = LineInput(1)
                ' Mid from position 5 drops the first four characters of each membership line.
                clustMembership(i) = Mid(szName, 5)
            Next

            If bDendogram = True Then
                ' Dendrogram lines are fixed-width: " 3  7 12.5" gives index 3 from chars 1-2,
                ' unit 7 from chars 4-5 and distance 12.5 from char 6 on.
                For i = 0 To nClusters - 1
                    szName = LineInput(1)
                    clustIndex(i) = CInt(Mid(szName, 1, 2))
                    clustUnit(i) = CInt(Mid(szName, 4, 2))
                    clustDist(i) = CDbl(Mid(szName, 6))
                Next
            End If

        Catch e As Exception
            Trace.WriteLine("    Failed to parse Cluster main output " & Now.ToString("H:mm:ss:ffff"))
            Trace.WriteLine(e.ToString)
            Trace.Flush()
        End Try
        FileClose(1)

    End Sub

    ''' <summary>
    ''' Loads a diagnostic file line by line into column A of a new "factordia" sheet, then splits
    ''' it into columns on runs of spaces.
    ''' </summary>
    Public Sub GetFactorDataFromDia(ByRef applicationObject As Object, ByVal theDiagFile As String)
        Dim wks As Object
        Dim fi(,) As Integer
        Dim dateCreated As Date

        ' Each TextToColumns fieldInfo pair is a column number and a data type; 1 is
        ' xlGeneralFormat, applied to columns 1 to 3.
        ReDim fi(2, 1)
        fi(0, 0) = 1
        fi(0, 1) = 1
        fi(1, 0) = 2
        fi(1, 1) = 1
        fi(2, 0) = 3
        fi(2, 1) = 1

        ' wks holds the active workbook here, not a worksheet.
        wks = applicationObject.ActiveWorkbook
        wks.Worksheets.Add()
        wks.ActiveSheet.Name = "factordia"
        wks.Sheets("factordia").Activate()
        wks.Sheets("factordia").Cells.ClearContents()
        wks.Sheets("factordia").Range("A1").Activate()
        wks = Nothing
        FileClose(1)

        FileOpen(1, theDiagFile, OpenMode.Input, OpenAccess.Read)
        dateCreated = FileDateTime(theDiagFile)
        Dim row As Integer = 0
        Do Until EOF(1)
            applicationObject.ActiveWorkbook.Sheets("factordia").Range("A1").Offset(row, 0).Value = LineInput(1)
            row = row + 1
        Loop
        FileClose(1)
        ' TextToColumns acts on the selection, so column A is selected first.
        applicationObject.ActiveWorkbook.ActiveSheet.Columns("A:A").Select()

        ' ConsecutiveDelimiter makes repeated spaces act as a single separator.
        applicationObject.Selection.TextToColumns(Destination:=applicationObject.Range("A1"), _
            DataType:=Microsoft.Office.Interop.Excel.XlTextParsingType.xlDelimited, _
            TextQualifier:=Microsoft.Office.Interop.Excel.XlTextQualifier.xlTextQualifierDoubleQuote, _
            ConsecutiveDelimiter:=True, TAB:=False, Semicolon:=False, Comma:=False, Space:=True, Other:=False, fieldInfo:=fi)

        applicationObject.Range("A1").Select()

    End Sub
End Class
