' Loads a diagnostics text file into a temporary "dia" worksheet and uses Excel's space-delimited
' TextToColumns to split it into cells. It then reads variance, attribute, mean and
' variance-explained blocks, plus optional preference-map statistics, from fixed cell positions. A
' second pass reads a listing file into memory and pulls out preference coordinates, point labels
' and X/Y/Z values. Every result goes back through ByRef arrays, and the temporary sheet is
' deleted at the end. The sheet parsing depends on the exact row layout of the diagnostics file.
Option Strict Off
Option Explicit On

Imports System.IO
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports PC_In_A_List
Imports PSPPlot

Imports GeneralMatrix
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Windows.Forms


Partial Public Class Positioning

    ''' <summary>
    ''' The caller must pass prefVariance with at least indexes 0 and 1 when the diagnostics file
    ''' holds the preference-map header, because both slots are replaced with new Double arrays. The
    ''' numPref value must equal the number of preference rows that follow the header line of the
    ''' listing file.
    ''' </summary>
    Public Sub getPositioningDataFromDia(ByRef applicationObject As Object, ByVal theInputFile As String, ByVal theDiagFile As String, _
                                ByRef variance As System.Array, ByRef t2attrs As System.Array, ByRef t2means As System.Array, ByRef t2Variance As System.Array, _
                                ByRef t2varExpl As System.Array, ByRef p1labels As System.Array, ByRef p1xvals As System.Array, ByRef p1yvals As System.Array, _
                                ByRef p1zvals As System.Array, ByVal numPref As Integer, ByRef prefXvals As System.Array, ByRef prefYvals As System.Array, _
                                ByRef prefZvals As System.Array, ByRef prefVariance As System.Array())
        Dim n As Integer
        Dim i As Integer
        Dim temp As Integer
        ' Each (column, format) pair gives TextToColumns the format for the first three columns;
        ' format 1 is Excel's general format.
        Dim twoERows(2, 1) As Integer
        Dim tempStRow As Integer
        Dim StrLn As String
        Dim Z As Integer

        Dim x As Double
        Dim y As Double
        Dim z1 As Double
        'Find the diagfile data grid.  Cycle through each line and trim down the length.

        With applicationObject.ActiveWorkbook
            ' Worksheets.Add makes the new sheet active, so the rename applies to it and every
            ' later "dia" reference reads this sheet.
            .Worksheets.Add()
            .ActiveSheet.Name = "dia"
            .Sheets("dia").Activate()
            .Sheets("dia").Cells.ClearContents()        ' Clear the sheet
            .Sheets("dia").Range("A1").Activate()       ' Go to the first cell as defined.
        End With

        twoERows(0, 0) = 1
        twoERows(0, 1) = 1
        twoERows(1, 0) = 2
        twoERows(1, 1) = 1
        twoERows(2, 0) = 3
        twoERows(2, 1) = 1

        ' File number 1 is reused for both input files, so it is closed first in case an earlier
        ' run left it open.
        FileClose(1)        ' close file if already open
        FileOpen(1, theDiagFile, OpenMode.Input, OpenAccess.Read)
        Dim fileDate As DateTime = FileDateTime(theDiagFile)
        Dim rowIndex As Integer
        rowIndex = 0
        Dim j As Integer
        j = 0   'This keeps track of the line number we are on in the output file.
        tempStRow = 0
        Dim stLn As Integer
        Do While EOF(1) = False
            StrLn = LineInput(1)
            ' j counts input lines, not sheet rows; when a long line is written as several rows,
            ' rowIndex moves ahead of j, and tempStRow keeps the input-line count.
            If StrLn = " Diagnostics for preference map (Metric vector model)" Then tempStRow = j
            j = j + 1
            ' A leading apostrophe makes Excel store a line starting with "=" as text instead of
            ' parsing it as a formula.
            If Left(StrLn, 1) = "=" Then
                StrLn = "'" & StrLn
            End If
            If Len(StrLn) > 255 Then

                ' Assigning the Double quotient to an Integer rounds it, e.g. a 600-character line
                ' gives 600/250+1 = 3.4, so 3 segments.
                stLn = Len(StrLn) / 250 + 1

                ' The segment count is written to the "segmentlines" named range on the "setup"
                ' sheet; the range must exist or this line fails.
                applicationObject.ActiveWorkbook.Sheets("setup").Range("segmentlines").Value = stLn

                i = 1
                For n = 1 To stLn
                    temp = Mid(StrLn, i, 250)

                    'Findout if we are pasting between cells or within the same cell
                    Z = 1
                    If temp <> "" Then
                        Do While Right(temp, 1) <> " "
                            temp = Mid(StrLn, i, 250 + Z)
                            Z = Z + 1
                        Loop
                        Do While Left(temp, 1) = " "
                            temp = Right(temp, Len(temp) - 1)
                            Z = Z + 1
                        Loop
                    End If

                    applicationObject.ActiveWorkbook.Sheets("dia").Range("A1").offset(rowIndex, 0).Value = temp
                    ' Each segment takes its own sheet row, and the read position moves past the
                    ' 250 characters plus the Z extra characters used for that segment.
                    i = i + 250 + Z
                    rowIndex = rowIndex + 1
                Next n
                StrLn = ""
            End If

            applicationObject.ActiveWorkbook.Sheets("dia").Range("A1").offset(rowIndex, 0).Value = StrLn
            rowIndex = rowIndex + 1
        Loop
        FileClose(1)

        ' A single space stops A1 from being empty when the file is empty or starts with a blank
        ' line.
        If applicationObject.ActiveWorkbook.Sheets("dia").Range("A1").Value = "" Then
            applicationObject.ActiveWorkbook.Sheets("dia").Range("A1").Value = " "
        End If

        ' Turning off alerts suppresses Excel's overwrite prompt from TextToColumns and its
        ' confirmation when the sheet is deleted at the end.
        applicationObject.DisplayAlerts = False

        applicationObject.ActiveWorkbook.Sheets("dia").Columns("A:A").Select()
        ' Runs of spaces count as one delimiter, so each whitespace-separated token lands in its
        ' own column from A onward.
        applicationObject.Selection.TextToColumns(Destination:=applicationObject.ActiveWorkbook.Sheets("dia").Range("A1"), _
            ConsecutiveDelimiter:=True, TAB:=False, Semicolon:=False, Comma:=False, Space:=True, Other:=False, _
            fieldInfo:=twoERows, DataType:=Excel.XlTextParsingType.xlDelimited, _
            TextQualifier:=Excel.XlTextQualifier.xlTextQualifierDoubleQuote, DecimalSeparator:=".", ThousandsSeparator:=",")

        applicationObject.ActiveWorkbook.Sheets("dia").Range("A1").Select()

        System.Diagnostics.Trace.WriteLine("      Starting to parse output data")
        System.Diagnostics.Trace.Flush()

        System.Diagnostics.Trace.WriteLine("      ...Variance")
        System.Diagnostics.Trace.Flush()
        rowIndex = 0
        ' This counts filled cells to the right starting at B8, e.g. B8:D8 filled gives rowIndex =
        ' 3.
        Do While Not IsNothing(applicationObject.Sheets("Dia").Range("B8").Offset(0, rowIndex).Value)
            rowIndex = rowIndex + 1
        Loop

        ' The array gets rowIndex + 1 slots, so the loop reads B8 through the first empty cell,
        ' inclusive.
        variance = Array.CreateInstance(GetType(System.Double), rowIndex + 1)
        For i = 0 To rowIndex
            StrLn = applicationObject.Sheets("Dia").Range("B8").offset(0, i).Value
            variance(i) = StrLn
        Next i

        System.Diagnostics.Trace.WriteLine("      ...Determining number of variables")
        System.Diagnostics.Trace.Flush()
        applicationObject.Sheets("Dia").Range("B17").Name = "mean00"
        i = 0
        ' Counting starts at offset -1, i.e. B16, and goes down until the first empty cell, so i
        ' is the number of attribute rows from B16 on.
        Do While applicationObject.Sheets("dia").Range("mean00").offset(i - 1, 0).Value <> ""
            i = i + 1
        Loop

        System.Diagnostics.Trace.WriteLine("      ...Getting attributes")
        System.Diagnostics.Trace.Flush()
        t2attrs = Array.CreateInstance(GetType(String), i)
        rowIndex = -1                        'rowindex has to be set back to -1 to compensate
        'for the increment at the beginning of the loop
        Do While rowIndex < i - 1
            rowIndex = rowIndex + 1
            t2attrs(rowIndex) = applicationObject.Sheets("dia").Range("mean00").offset(rowIndex - 1, 0).Value
        Loop

        System.Diagnostics.Trace.WriteLine("      ...Getting means")
        System.Diagnostics.Trace.Flush()
        t2means = Array.CreateInstance(GetType(Double), i)
        rowIndex = -1
        Do While rowIndex < i - 1
            rowIndex = rowIndex + 1
            t2means(rowIndex) = applicationObject.Sheets("dia").Range("mean00").offset(rowIndex - 1, 1).Value
        Loop
        System.Diagnostics.Trace.WriteLine("      ...Getting next Variance")
        System.Diagnostics.Trace.Flush()
        t2Variance = Array.CreateInstance(GetType(Double), i)
        rowIndex = -1
        Do While rowIndex < i - 1
            rowIndex = rowIndex + 1
            t2Variance(rowIndex) = applicationObject.Sheets("dia").Range("mean00").offset(rowIndex - 1, 2).Value
        Loop
        System.Diagnostics.Trace.WriteLine("      ...Getting variance explained")
        System.Diagnostics.Trace.Flush()
        t2varExpl = Array.CreateInstance(GetType(Double), i)
        rowIndex = -1
        Do While rowIndex < i - 1
            rowIndex = rowIndex + 1
            t2varExpl(rowIndex) = applicationObject.Sheets("dia").Range("mean00").offset(rowIndex - 1, 3).Value


        Loop
        'variance explained each att (two times)(not much info)
        'now get preference info
        If tempStRow <> 0 Then
            ' The named start is row 7 + tempStRow in column B, which only matches the header's
            ' row when no earlier line was split into segments.
            applicationObject.Sheets("dia").Range("B7").Offset(tempStRow, 0).Name = "prefStart"

            ' Both arrays get numPref + 1 slots: the loop fills rows 0..numPref from columns C and
            ' D, then the last slot is overwritten with a value read numPref + 7 rows below the
            ' start.
            prefVariance(0) = Array.CreateInstance(GetType(Double), numPref + 1)
            prefVariance(1) = Array.CreateInstance(GetType(Double), numPref + 1)


            'Fix segment issue
            For rowIndex = 0 To numPref
                prefVariance(0)(rowIndex) = applicationObject.Sheets("dia").Range("prefStart").Offset(rowIndex, 1).Value
                prefVariance(1)(rowIndex) = applicationObject.Sheets("dia").Range("prefStart").Offset(rowIndex, 2).Value

            Next rowIndex
            'variance explained each pref
            prefVariance(0)(numPref) = applicationObject.Sheets("dia").Range("prefStart").Offset(numPref + 7, 1).Value
            'variance explained by t2
            prefVariance(1)(numPref) = applicationObject.Sheets("dia").Range("prefStart").Offset(numPref + 7, 2).Value
        End If

        System.Diagnostics.Trace.WriteLine("      ...Begin parsing *.lst output file")
        System.Diagnostics.Trace.Flush()

        FileClose(1)
        FileOpen(1, theInputFile, OpenMode.Input, OpenAccess.Read)
        Dim temparray As Char()
        ReDim temparray(0)
        temparray(0) = " "

        'figure out the length of the file
        n = 0
        System.Diagnostics.Trace.WriteLine("      ...Counting Lines")
        System.Diagnostics.Trace.Flush()
        ' A first pass counts the lines so the labels array can be sized before a second pass
        ' reads them.
        While Not EOF(1)
            StrLn = LineInput(1)
            n = n + 1
        End While
        ' labels(n) has n + 1 slots (0..n); index 0 holds the listing's first line, which is never
        ' parsed.
        Dim labels(n) As String

        FileClose(1)
        FileOpen(1, theInputFile, OpenMode.Input, OpenAccess.Read)

        ' read the lines into the array
        i = 0
        While Not EOF(1)
            labels(i) = LineInput(1)
            i = i + 1
        End While

        'Figure out the attributes and store them.
        'preference data is sparse, so need to account for that.

        System.Diagnostics.Trace.WriteLine("      ...Store pref data if there is any")
        System.Diagnostics.Trace.Flush()
        i = 0
        If numPref > 0 Then
            System.Diagnostics.Trace.WriteLine(".....There is pref data, storing it")
            prefXvals = Array.CreateInstance(GetType(Double), numPref)
            prefYvals = Array.CreateInstance(GetType(Double), numPref)
            prefZvals = Array.CreateInstance(GetType(Double), numPref)
            Do While i < numPref

                labels(i + 1) = labels(i + 1).Insert(labels(i + 1).Length, New String(" "c, 30))
                Dim tokens() As String
                tokens = Regex.Split(labels(i + 1).Replace(Chr(34), String.Empty).Trim, "\s+")

                prefXvals(i) = CDbl(tokens(1))
                prefYvals(i) = CDbl(tokens(2))
                ' A row with only name, X and Y gets Z = 0.
                If tokens.Length > 3 Then
                    prefZvals(i) = CDbl(tokens(3))
                Else
                    prefZvals(i) = 0
                End If
                i = i + 1
            Loop
        End If

        'Now get the labels.
        System.Diagnostics.Trace.WriteLine("      ...Get labels")
        System.Diagnostics.Trace.Flush()
        i = numPref
        p1labels = Array.CreateInstance(GetType(String), n - 1)
        Do While i < n - 1
            StrLn = labels(i + 1)
            ' The label is characters 1 to 14 of the line with surrounding spaces removed;
            ' temparray holds the single space used as the trim set.
            p1labels(i - numPref) = StrLn.Substring(1, 14).Trim(temparray)
            i = i + 1
        Loop

        'Now get x, y, z values.  Need to insert a bunch of spaces for the x,y, and z parse.
        p1xvals = Array.CreateInstance(GetType(Double), n - 1)
        p1yvals = Array.CreateInstance(GetType(Double), n - 1)
        p1zvals = Array.CreateInstance(GetType(Double), n - 1)

        System.Diagnostics.Trace.WriteLine("      ...Extract X,Y,Z values for perceptual map")
        System.Diagnostics.Trace.Flush()
        Dim tempNumeric As Boolean = True
        For i = 1 + numPref To n - 1
            ' Thirty trailing spaces keep the fixed-position Substring calls from running past the
            ' end of a short line, which needs at least 50 characters.
            labels(i) = labels(i).Insert(labels(i).Length, New String(" "c, 30))
            ' X, Y and Z are 7-character fields starting at columns 21, 32 and 43 of each point
            ' line.
            Dim tempx As String = labels(i).Substring(21, 7)
            Dim tempy As String = labels(i).Substring(32, 7)
            Dim tempz As String = labels(i).Substring(43, 7)
            x = CDbl(tempx)
            y = CDbl(tempy)

            ' tempNumeric latches: once one Z field is not numeric, that point and every later
            ' point get Z = 0, even if their Z fields are numeric.
            If tempNumeric = True Then
                If IsNumeric(tempz) Then
                    z1 = CDbl(tempz)
                Else
                    z1 = 0.0
                    tempNumeric = False
                End If
            Else
                z1 = 0.0
                tempNumeric = False
            End If
            p1xvals(i - (numPref + 1)) = x
            p1yvals(i - (numPref + 1)) = y
            p1zvals(i - (numPref + 1)) = z1
        Next i

        Try
            ' A failed delete is only traced, so the method still returns its parsed arrays.
            applicationObject.Sheets("dia").Delete()
        Catch ex As Exception
            'This doesn't seem to happen anymore since I changed everything to start from temp up.
            System.Diagnostics.Trace.WriteLine("      *** Failed to delete data manipulation sheet ***")
        End Try

        System.Diagnostics.Trace.WriteLine("      ...Done parsing temp file.")
        System.Diagnostics.Trace.Flush()

    End Sub
End Class
