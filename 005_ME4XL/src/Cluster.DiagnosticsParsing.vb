' Reads a plain-text diagnostics file into a new worksheet named "dia" in the active Excel
' workbook, one line per row in column A, and names the rows where known section headers appear.
' It then splits column A into columns at spaces and reads numbers back out of cells at fixed
' offsets from those named ranges. Factor results go to CumFactorAnalysis, FactorScoreMatrix and
' FactorLoadingMatrix. Cluster results go to ClusterDiagnostics, MeanTable and ClusterProportion,
' using either a Ward's layout or a k-means layout. The caller must pre-size the ByRef jagged
' arrays, because the method only assigns their elements.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Cluster
    ''' <summary>
    ''' Rows 0 to varNum-1 of MeanTable come from the "mean00" table and the next varDiscNum rows
    ''' from "mean01". DiscriFuncsAvail comes back True only when the discriminant correlation
    ''' header was read.
    ''' </summary>
    Public Sub GetClusterDataFromDia( _
        ByVal custNum As Integer, _
        ByVal myClustNum As Integer, _
        ByVal varNum As Integer, _
        ByVal varDiscNum As Integer, _
        ByRef applicationObject As Object, _
        ByVal theDiagFile As String, _
        ByRef CumFactorAnalysis As Array, _
        ByRef FactorScoreMatrix() As Array, _
        ByRef FactorLoadingMatrix() As Array, _
        ByRef ClusterVariableMeans() As Array, _
        ByRef ClusterDiagnostics() As Array, _
        ByRef MeanTable() As Array, _
        ByRef ClusterProportion As Array, _
        ByRef DiscriFuncsAvail As Boolean)

        Dim hm As Integer
        Dim hn As Integer
        Dim theString As String
        Dim associatedText As String
        ' Each row pairs a column number with data type 1 (general format) for the first three
        ' columns that TextToColumns produces.
        Dim fieldInfoFixed(2, 1) As Integer
        fieldInfoFixed(0, 0) = 1
        fieldInfoFixed(0, 1) = 1
        fieldInfoFixed(1, 0) = 2
        fieldInfoFixed(1, 1) = 1
        fieldInfoFixed(2, 0) = 3
        fieldInfoFixed(2, 1) = 1

        Dim m As Integer
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim l As Integer
        Dim n As Integer
        Dim o As Integer
        Dim p As Integer
        Dim dateMarker As Date
        Dim numOfSegments As Integer
        Dim graphCommand As String
        Dim segOnset As Integer
        Dim overhang As Integer
        Dim ex As Exception

        Try
            ' If any step here throws, for example on a duplicate sheet name, the rest of the
            ' block is skipped and only a trace line is written.
            With applicationObject.ActiveWorkbook
                .Worksheets.Add()
                .ActiveSheet.Name = "dia"
                .Sheets("dia").Activate()
                .Sheets("dia").Cells.ClearContents()
                .Sheets("dia").Range("A1").Activate()
            End With
        Catch ex
            Trace.WriteLine("GALLANEX CLUST: GDDFD Clear dia Exception.")
            Trace.Flush()
        End Try

        ' Closing file number 1 first releases it if it is still open, so FileOpen can reuse the
        ' number.
        FileClose(1)
        FileOpen(1, theDiagFile, OpenMode.Input)
        Try
        dateMarker = FileDateTime(theDiagFile)
        With applicationObject
            Dim startFactor As Boolean = False
            Dim startDiscri As Boolean = False
            DiscriFuncsAvail = False

            m = 0
            i = 0
            p = 0
            ' i counts input lines, while p counts sheet rows. A long line fills several rows, so
            ' p can run ahead of i.
            Do Until EOF(1)
                theString = LineInput(1)
                i = i + 1
                If theString = " Diagnostics for factor analysis" Then
                    ' p counts sheet rows written so far, so offset p is the header's own row even
                    ' when an earlier line has been split into segments.
                    applicationObject.Sheets("dia").Range("A1").Offset(p, 0).Name = "FactorStart"
                    startFactor = True
                End If
                If theString = " Diagnostics for the cluster analysis" Then
                    applicationObject.Sheets("dia").Range("A1").Offset(p, 0).Name = "ClusterStart"
                End If
                If theString = " Diagnostics for Discriminant Analysis" Then
                    applicationObject.Sheets("dia").Range("A1").Offset(p, 0).Name = "DiscriStart"
                    startDiscri = True
                End If
                If theString = " Means for each variable in each cluster:" Then
                    applicationObject.Sheets("dia").Range("A1").Offset(p, 0).Name = "mean00"
                End If
                If theString = " Means for variables in each cluster" Then
                    ' The offsets put these names on the first data cell below the header. They
                    ' assume the table starts a fixed number of rows after its header text.
                    applicationObject.Sheets("dia").Range("A1").Offset(p + 4, 1).Name = "mean01"
                End If
                If theString = " The following table lists the cluster number to which a row element" Then
                    applicationObject.Sheets("dia").Range("A1").Offset(p + 8, 1).Name = "Membership"
                End If
                If theString = " The following table lists the probabilities of each row element" Then
                    applicationObject.Sheets("dia").Range("A1").Offset(p + 8, 1).Name = "MemberProbability"
                End If
                If theString = " Correlation of variables with each significant discriminant function" Then
                    applicationObject.Sheets("dia").Range("A1").Offset(p + 5, 1).Name = "DiscriFuncs"
                    DiscriFuncsAvail = True
                End If
                ' The leading apostrophe makes Excel store the line as text.
                If Left(theString, 1) = "=" Then theString = "'" & theString 'excel thinks that equals signs signify formulas
                ' Lines longer than 255 characters are cut into pieces of about 250 characters
                ' that end on a space. For a 600-character line, 600/250 = 2.4 rounds to 2, plus 1
                ' gives 3 segments.
                If Len(theString) > 255 Then
                    numOfSegments = Len(theString) / 250 + 1
                    ' This needs a "setup" sheet with a range named "segmentlines". If either is
                    ' missing, the error leaves the loop and the file is closed in Finally.
                    applicationObject.ActiveWorkbook.Sheets("setup").Range("segmentlines").Value = numOfSegments
                    segOnset = 1
                    For j = 1 To numOfSegments
                        associatedText = Mid(theString, segOnset, 250)
                        overhang = 1
                        ' An empty segment, which appears when segOnset has passed the end of the
                        ' line, is still written as a blank row.
                        If associatedText <> "" Then
                            ' overhang is one more than the number of characters past 250 that
                            ' were taken, so the next segment starts after them.
                            Do While Right(associatedText, 1) <> " " AndAlso segOnset - 1 + Len(associatedText) < Len(theString) 'Stretch the string until a space or the end of the line is encountered.
                                associatedText = Mid(theString, segOnset, 250 + overhang)
                                overhang = overhang + 1
                            Loop
                            Do While Left(associatedText, 1) = " " 'No leading spaces!
                                associatedText = Right(associatedText, Len(associatedText) - 1)
                            Loop

                        End If
                        applicationObject.ActiveWorkbook.Sheets("dia").Range("A1").Offset(p, 0).Value = associatedText 'variable p is used instead of (i+increment-1)
                        ' Advances past the characters taken, which include the space the
                        ' segment ended on.
                        segOnset = segOnset + 250 + overhang - 1
                        p = p + 1 'because if a break occurs in a line
                    Next
                    ' Clearing theString makes the write below add one more blank row, so a split
                    ' line takes numOfSegments + 1 rows.
                    theString = ""
                End If
                applicationObject.ActiveWorkbook.Sheets("dia").Range("A1").Offset(p, 0).Value = theString
                p = p + 1 'because if a break occurs in a line
            Loop

            'Reading file into
            applicationObject.StatusBar = "Adjusting template with new data. Please wait.... "
            Trace.WriteLine("            Read file ")
            Trace.Flush()

            ' A space is put into an empty A1 on the active sheet before the whole column is
            ' split.
            If applicationObject.Range("A1").Value = "" Then
                applicationObject.Range("A1").Value = " "
            End If

            applicationObject.ActiveWorkbook.ActiveSheet.Columns("A:A").Select()
            'Chr(10) and Chr(13) throw off the comma delimited text to columns function.
            applicationObject.Selection.TextToColumns(Destination:=applicationObject.Range("A1"), DataType:=Excel.XlTextParsingType.xlDelimited,
                    TextQualifier:=Excel.XlTextQualifier.xlTextQualifierDoubleQuote, ConsecutiveDelimiter:=True, TAB:=False, Semicolon:=False,
                    Comma:=False, Space:=True, Other:=False, fieldInfo:=fieldInfoFixed)
            applicationObject.Range("A1").Select()
            hm = 0
            j = 1
            applicationObject.DisplayAlerts = True

            If startFactor Then
                Trace.WriteLine("            Processing Factor")
                Trace.Flush()
                CumFactorAnalysis = Array.CreateInstance(GetType(Double), 15)
                j = 0
                ' Row 5 below FactorStart holds the cumulative table's header and row 6 its
                ' values. Reading stops at the first blank header cell. The array has room for 15
                ' values only.
                While .Sheets("dia").Range("FactorStart").offset(5, j).Value <> "" ' tests for end of cumulative factor table.  Some kluge programming going on here!
                    CumFactorAnalysis(j) = CDbl(.Sheets("dia").Range("FactorStart").offset(6, j).Value)
                    j = j + 1
                End While
                n = 0
                ' Score rows start 10 rows below FactorStart. n is the number of rows before
                ' column B is blank.
                Do While .Sheets("dia").Range("FactorStart").offset(n + 10, 1) <> "" ' tests to see how many cases
                    n = n + 1
                Loop

                ' Sixteen columns are read, from 0 to 15, whatever the number of factors, so
                ' FactorScoreMatrix needs at least 16 slots. Blank cells convert to 0.
                For k = 0 To 15 'assign a value to be put in the new boundary
                    FactorScoreMatrix(k) = Array.CreateInstance(GetType(Double), n)
                Next
                For j = 0 To n - 1
                    For k = 0 To 15
                        FactorScoreMatrix(k)(j) = CDbl(.Sheets("dia").Range("FactorStart").Offset(10 + j, k)) 'j is the member. k is the particular diagnostic
                    Next
                Next
                o = 0
                ' Loadings start n+15 rows below FactorStart. With n = 20, scores fill rows 10 to
                ' 29 and loadings start at row 35.
                Do While .Sheets("dia").Range("FactorStart").offset(n + 15 + o, 1).Value <> "" ' tests to see how many cases
                    o = o + 1
                Loop

                Trace.WriteLine("            Checking for labels ")
                Trace.Flush()
                For j = 0 To o - 1 'first defines the number of labels.
                    ' A non-numeric column C means the variable name was split into several words.
                    ' The words up to the first numeric cell are joined back into column B. Then
                    ' myClustNum+1 values are shifted left so they start in column C.
                    If Not IsNumeric(.Sheets("dia").Range("FactorStart").offset(n + 15 + j, 2).Value) Then 'checks each case to determine whether at end of factor loading
                        graphCommand = ""
                        l = 1
                        ' If a name spans columns B to D and the numbers start in E, l ends at 4,
                        ' and the copy below moves columns 4 onward to columns 2 onward.
                        Do While Not IsNumeric(.Sheets("dia").Range("FactorStart").offset(n + 15 + j, l).Value) 'collects the label until the first column with a number
                            graphCommand = graphCommand & .Sheets("dia").Range("FactorStart").offset(n + 15 + j, l).Value & " "
                            l = l + 1
                        Loop

                        graphCommand = RTrim(graphCommand) 'gets rid of extra spaces at end of string.
                        .Sheets("dia").Range("FactorStart").offset(n + 15 + j, 1).Value = graphCommand
                        For k = 0 To myClustNum
                            .Sheets("dia").Range("FactorStart").offset(n + 15 + j, k + 2).Value = _
                            .Sheets("dia").Range("FactorStart").offset(n + 15 + j, k + l).Value
                        Next
                    End If
                Next
                For k = 0 To 15
                    FactorLoadingMatrix(k) = Array.CreateInstance(GetType(Double), o)
                Next


                ' Row j gives one variable. FactorLoadingMatrix(k) takes column k+1.
                For j = 0 To o - 1
                    For k = 0 To 15
                        FactorLoadingMatrix(k)(j) = CDbl(.Sheets("dia").Range("FactorStart").offset(n + 15 + j, k + 1)) 'j is the member. k is the particular diagnostic
                    Next
                Next
            End If


            ' "pair(s)" here means correlated-variable tables come before the cluster results. hn
            ' counts their rows. ClusterStart is moved 7+hn rows down, and its old cell is kept as
            ' ClusterStartOne.
            If .Range("ClusterStart").offset(3, 3).Value = "pair(s)" Then
                Trace.WriteLine("            Finding correlated variables")
                Trace.Flush()
                hn = 0
                While .Sheets("Dia").Range("ClusterStart").offset(9 + hn, 1).Value <> ""   'finds the last differential significance table
                    hn = hn + 1
                End While
                .Range("ClusterStart").Name = "ClusterStartOne"
                .Range("ClusterStartOne").offset(7 + hn, 0).Name = "ClusterStart"
            End If
            ' "The" in column B, three rows down, marks the Ward's layout, which holds a
            ' membership table ahead of the means.
            If .Range("ClusterStart").offset(3, 1).Value = "The" Then

                Trace.WriteLine("            Parsing Ward's output")
                Trace.Flush()
                n = custNum
                For j = 0 To myClustNum
                    ' Index 0 is allocated but left at zeros. Index k takes membership column k-1
                    ' for each of the custNum rows.
                    ClusterDiagnostics(j) = Array.CreateInstance(GetType(Integer), custNum)
                Next
                For j = 0 To custNum - 1
                    For k = 1 To myClustNum
                        ClusterDiagnostics(k)(j) = .Sheets("dia").Range("Membership").offset(j, k - 1).Value
                    Next
                Next

                ' This moves "mean00" to five rows past the end of the membership table, replacing
                ' the cell named when its header was read.
                .Sheets("Dia").Range("Membership").offset(custNum + 5, 0).Name = "mean00"

                For k = 0 To myClustNum
                    MeanTable(k) = Array.CreateInstance(GetType(Double), varNum + varDiscNum)
                Next
                For j = 0 To varNum - 1
                    For k = 0 To myClustNum
                        ' MeanTable(k) takes column k+1, so MeanTable(0) reads the column right
                        ' after the variable label.
                        MeanTable(k)(j) = CDbl(.Sheets("dia").Range("mean00").offset(j, k + 1).Value)
                    Next
                Next


                ' Proportions sit varNum+2 rows below mean00. With varNum = 5 they are row 7,
                ' columns 1 to myClustNum.
                ClusterProportion = Array.CreateInstance(GetType(Double), myClustNum)
                For k = 1 To myClustNum
                    ClusterProportion(k - 1) = .Sheets("dia").Range("mean00").offset(varNum + 2, k).Value
                Next

            Else 'There is now two steps to the analysis, a pre-determinerd k-means analysis and a Ward's analysis

                Trace.WriteLine("            Parsing K-Means output")
                Trace.Flush()
                ' In the k-means layout, the means table starts 7 rows down and one column right
                ' of ClusterStart.
                .Sheets("Dia").Range("ClusterStart").offset(7, 1).Name = "mean00"
                For k = 0 To myClustNum
                    MeanTable(k) = Array.CreateInstance(GetType(Double), varNum + varDiscNum)
                Next
                For j = 0 To varNum - 1
                    For k = 0 To myClustNum
                        MeanTable(k)(j) = CDbl(.Sheets("dia").Range("mean00").offset(j, k + 1).Value)
                    Next
                Next


                ClusterProportion = Array.CreateInstance(GetType(Double), myClustNum)
                For k = 1 To myClustNum
                    ClusterProportion(k - 1) = .Sheets("dia").Range("mean00").offset(varNum + 2, k).Value
                Next

            End If
            ' Discriminant-variable means are stored after the varNum regular means, from
            ' "mean01". This range exists only if its header was read.
            If varDiscNum > 0 Then '1/12/2005
                For j = 0 To varDiscNum - 1
                    For k = 0 To myClustNum
                        MeanTable(k)(j + varNum) = CDbl(.Sheets("dia").Range("mean01").offset(j, k + 1).Value)
                    Next
                Next
            End If
            applicationObject.StatusBar = "Displaying..."
            Trace.WriteLine("            Finished parsing")
            Trace.Flush()

        End With
        Finally
            ' Finally closes the file even when parsing throws, and the exception still reaches
            ' the caller.
            FileClose(1)
        End Try

    End Sub

End Class
