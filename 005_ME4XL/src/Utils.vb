' Writes Excel workbook helpers for a modelling add-in: a workbook presence check, sheet-qualified
' range references, help-file and assembly-directory paths, and grid layout on worksheets.
' FormatGrid and FormatSubGrid take a worksheet, a top-left cell and a row and column count, then
' set titles, shaded header cells, borders and alignment through late-bound COM calls. FormatGrid
' places a title, optional subtitle rows and a combined axis label above its grid. FormatSubGrid
' puts its title in the corner cell of the header row instead. Neither keeps state between calls,
' so they can be called in any order.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.IO

Public Class Utils


    ''' <summary>
    ''' Returns False and shows a warning box when no workbook object was passed. The ByRef argument
    ''' is only read, never reassigned.
    ''' </summary>
    Public Shared Function ValidWB(ByRef wb As Object) As Boolean

        If wb Is Nothing Then
            MsgBox("Please open data workbook before running model.", MsgBoxStyle.Exclamation, "Error!")
            ValidWB = False
            Exit Function
        End If

        ValidWB = True

    End Function


    ''' <summary>
    ''' Builds a sheet-qualified reference formula for a range. Each assignment overwrites the one
    ''' before, so only the last, R1C1-style, line sets the result. For example, cell B12 on sheet
    ''' "DE IO" gives ='DE IO'!R12C2, and a block B12:C14 gives ='DE IO'!R12C2:R14C3.
    ''' </summary>
    Public Shared Function RangeToSeries(ByRef zobj As Microsoft.Office.Interop.Excel.Range) As String
        Dim series As String

        'Full reference from excel with sheet name and range address
        'We use the following format
        '='DE IO'!$B$12

        series = "='" & zobj.Worksheet.Name & "'!" & zobj.Address(ReferenceStyle:=Microsoft.Office.Interop.Excel.XlReferenceStyle.xlA1)

        series = "='" & zobj.Worksheet.Name & "'!" & zobj.Address(ReferenceStyle:=Microsoft.Office.Interop.Excel.XlReferenceStyle.xlA1)

        series = "='" & zobj.Worksheet.Name & "'!" & zobj.Address(ReferenceStyle:=Microsoft.Office.Interop.Excel.XlReferenceStyle.xlR1C1)

        series = "='" & zobj.Worksheet.Name & "'!" & zobj.Address(ReferenceStyle:=Microsoft.Office.Interop.Excel.XlReferenceStyle.xlR1C1)

        series = "='" & zobj.Worksheet.Name & "'!" & zobj.Address(ReferenceStyle:=Microsoft.Office.Interop.Excel.XlReferenceStyle.xlR1C1)


        RangeToSeries = series

    End Function


    ''' <summary>
    ''' Joins the install directory and the help file name with no separator in between, so the path
    ''' from GetPath must already end in one.
    ''' </summary>
    Public Shared Function HelpNamespace() As String
        Dim sMEdir As String

        sMEdir = InstallInfo.GetPath(False)

        HelpNamespace = (sMEdir & "MExl.chm")

    End Function

    ''' <summary>
    ''' Finds the directory of the assembly that defines Amebsa. An instance is created only so that
    ''' GetType can reach that type. The result starts as an empty string before the lookup runs.
    ''' </summary>
    Public Shared Function GetPath4ME4XLViaAssembly() As String
        Dim thisAssem As Reflection.Assembly
        Dim amebsaInst As Amebsa
        Dim aType As Type
        Dim codebase As String

        GetPath4ME4XLViaAssembly = ""

        amebsaInst = New Amebsa
        aType = amebsaInst.GetType()
        thisAssem = Reflection.Assembly.GetAssembly(aType)
        codebase = thisAssem.CodeBase

        'Trim file:///  off codebase
        GetPath4ME4XLViaAssembly = Path.GetDirectoryName(codebase)
        ' The CodeBase is a URI string rather than a plain file path. GetDirectoryName removes the
        ' file name, and Substring(6) drops the first six characters of the scheme prefix that are
        ' left. The returned directory has no trailing separator.
        GetPath4ME4XLViaAssembly = GetPath4ME4XLViaAssembly.Substring(6)


    End Function

    ''' <summary>
    ''' Lays out a grid whose title sits in the top-left cell of the header row. With startRow 5,
    ''' startCol 2, numRows 3 and numCols 4, the header is B5:F5, the row-label column is B5:B8 and
    ''' the data area is C6:F8. The corner cell B5 belongs to both the header and the label column.
    ''' </summary>
    Public Shared Sub FormatSubGrid(ByRef wks As Object, ByVal startRow As Integer, ByVal startCol As Integer, ByVal numRows As Integer, ByVal numCols As Integer, ByVal title1 As String)
        Dim wks2, rng, frmt As Object

        ' wks2 is a late-bound alias of the worksheet, and the range endpoints are taken from wks
        ' itself. Both refer to the same sheet.
        wks2 = wks
        frmt = wks2.Cells(startRow, startCol)
        frmt.Value = title1

        'Format for bold
        frmt = wks2.Cells(startRow, startCol)
        frmt.Font.Bold = True

        '-----------------
        'Format Titles
        '-----------------

        rng = wks2.Range(wks.cells(startRow, startCol), wks.cells(startRow, (startCol + numCols)))

        ' The whole header row, corner cell included, gets colour index 15, a solid pattern, an
        ' outline, centring and wrapped text.
        rng.Interior.ColorIndex = 15
        rng.Interior.Pattern = XlPattern.xlPatternSolid
        rng.BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin)
        rng.HorizontalAlignment = XlHAlign.xlHAlignCenter
        rng.VerticalAlignment = XlVAlign.xlVAlignCenter
        rng.WrapText = True

        ' The column headings to the right of the corner get their own outline. Inside vertical
        ' borders are added only when there is more than one column.
        With wks2.Range(wks.cells(startRow, (startCol + 1)), wks.cells(startRow, (startCol + numCols)))
            .BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin)

            If numCols > 1 Then
                With .Borders(XlBordersIndex.xlInsideVertical)
                    .LineStyle = XlLineStyle.xlContinuous
                    .Weight = XlBorderWeight.xlThin
                    .ColorIndex = XlColorIndex.xlColorIndexAutomatic
                End With
            End If
        End With

        '---------------------------------------------------
        'Format Labels and Data Grid
        '-----------------------------
        'We don't highlight the data area for data grids
        Trace.WriteLine("       formatting row headings" & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        ' The label column runs from the header row down numRows rows. Inside horizontal lines are
        ' drawn only when that span has more than one row.
        With wks2.Range(wks.cells(startRow, startCol), wks.cells((startRow + numRows), startCol))
            .Interior.ColorIndex = 15
            .Interior.Pattern = XlPattern.xlPatternSolid
            .BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin)
            .VerticalAlignment = XlVAlign.xlVAlignCenter

            If numRows > 1 Then
                With .Borders(XlBordersIndex.xlInsideHorizontal)
                    .LineStyle = XlLineStyle.xlContinuous
                    .Weight = XlBorderWeight.xlThin
                    .ColorIndex = XlColorIndex.xlColorIndexAutomatic
                End With
            End If
        End With

        Trace.WriteLine("       formatting grid data area " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        'Loop for col area
        With wks2.Range(wks.cells(startRow + 1, startCol + 1), wks.cells((startRow + numRows), (startCol + numCols)))
            .VerticalAlignment = XlVAlign.xlVAlignCenter
            .BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin)

            If numCols > 1 Then

                With .Borders(XlBordersIndex.xlInsideVertical)
                    .LineStyle = XlLineStyle.xlContinuous
                    .Weight = XlBorderWeight.xlThin
                    .ColorIndex = XlColorIndex.xlColorIndexAutomatic
                End With
            End If

            If numRows > 1 Then

                With .Borders(XlBordersIndex.xlInsideHorizontal)
                    .LineStyle = XlLineStyle.xlContinuous
                    .Weight = XlBorderWeight.xlThin
                    .ColorIndex = XlColorIndex.xlColorIndexAutomatic
                End With

            End If

        End With

    End Sub

    ''' <summary>
    ''' Lays out a stand-alone grid with a title, subtitle rows and a header row below them. The
    ''' header row is always at startRow + 2 + st_rows, even when the title or subtitle is empty.
    ''' With startRow 1 and st_rows 1, the title is in row 1, the subtitle in rows 2 and 3, the
    ''' header in row 4, and the data in rows 5 to 4 + numRows.
    ''' </summary>
    Public Shared Sub FormatGrid(ByRef wks As Object, ByVal startRow As Integer, ByVal startCol As Integer, ByVal numRows As Integer, ByVal numCols As Integer, ByVal title1 As String, ByVal subtitle As String, ByVal st_rows As Integer, ByVal rowlabel As String, ByVal collabel As String)
        Dim wks2, rng, frmt As Object
        Dim rn As Integer

        'Standard standalone format for data grids and subgrids
        If Not (title1 = "" Or IsNothing(title1)) Then

            wks2 = wks
            frmt = wks2.Cells(startRow, startCol)
            frmt.Value = title1

            frmt = wks2.Cells(startRow, startCol)
            With frmt.Font
                .Size = 14
                .Italic = True
                .Bold = True
                .ColorIndex = 41
            End With
        End If

        If Not (subtitle = "" Or IsNothing(subtitle)) Then
            wks2 = wks
            frmt = wks2.Cells(startRow + 1, startCol)
            frmt.Value = subtitle
            frmt = wks2.Cells(startRow + 1, startCol)
            frmt.Font.Bold = True

            frmt = wks2.Cells(startRow + 1, startCol)
            frmt.Font.ColorIndex = 48


            ' The loop runs from 0 to st_rows inclusive, so it writes st_rows + 1 subtitle rows.
            ' Its first pass rewrites the cell already set above.
            For rn = 0 To st_rows
                frmt = wks2.Cells(startRow + 1 + rn, startCol)
                frmt.Value = subtitle
                frmt = wks2.Cells(startRow + 1 + rn, startCol)
                frmt.Font.Bold = True

                frmt = wks2.Cells(startRow + 1 + rn, startCol)
                frmt.Font.ColorIndex = 48


            Next

        End If

        'Add label for Column Data (2 rows down from subtitle)
        wks2 = wks
        ' The header's corner cell holds the column label and row label, joined by " / ".
        frmt = wks2.Cells(startRow + 2 + st_rows, startCol)
        frmt.Value = collabel & " / " & rowlabel
        frmt = wks2.Cells(startRow + 2 + st_rows, startCol)
        frmt.Font.Bold = True

        Trace.WriteLine("       formatting column headings" & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        '-----------------
        'Format Titles
        '-----------------

        rng = wks2.Range(wks.cells(startRow + 2 + st_rows, startCol), wks.cells(startRow + 2 + st_rows, (startCol + numCols)))

        rng.Interior.ColorIndex = 15
        rng.Interior.Pattern = XlPattern.xlPatternSolid
        rng.BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin)
        rng.HorizontalAlignment = XlHAlign.xlHAlignCenter
        rng.VerticalAlignment = XlVAlign.xlVAlignCenter
        rng.WrapText = True

        With wks2.Range(wks.cells((startRow + 2 + st_rows), (startCol + 1)), wks.cells((startRow + 2 + st_rows), (startCol + numCols)))
            .BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin)

            If numCols > 1 Then
                With .Borders(XlBordersIndex.xlInsideVertical)
                    .LineStyle = XlLineStyle.xlContinuous
                    .Weight = XlBorderWeight.xlThin
                    .ColorIndex = XlColorIndex.xlColorIndexAutomatic
                End With
            End If
        End With

        '---------------------------------------------------
        'Format Labels and Data Grid
        '-----------------------------
        'We don't highlight the data area for data grids
        Trace.WriteLine("       formatting row headings" & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        ' The label column starts at the header row, so it covers numRows + 1 cells.
        With wks2.Range(wks.cells(startRow + 2 + st_rows, startCol), wks.cells((startRow + 2 + st_rows + numRows), startCol))
            .Interior.ColorIndex = 15
            .Interior.Pattern = XlPattern.xlPatternSolid
            .BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin)
            .VerticalAlignment = XlVAlign.xlVAlignCenter

            'If row label present
            If numRows > 1 Then
                With .Borders(XlBordersIndex.xlInsideHorizontal)
                    .LineStyle = XlLineStyle.xlContinuous
                    .Weight = XlBorderWeight.xlThin
                    .ColorIndex = XlColorIndex.xlColorIndexAutomatic
                End With
            End If
        End With

        Trace.WriteLine("       formatting grid data area " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        'Loop for col area
        With wks2.Range(wks.cells(startRow + 3 + st_rows, startCol + 1), wks.cells((startRow + 2 + st_rows + numRows), (startCol + numCols)))
            .VerticalAlignment = XlVAlign.xlVAlignCenter
            .BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin)

            If numCols > 1 Then

                With .Borders(XlBordersIndex.xlInsideVertical)
                    .LineStyle = XlLineStyle.xlContinuous
                    .Weight = XlBorderWeight.xlThin
                    .ColorIndex = XlColorIndex.xlColorIndexAutomatic
                End With
            End If

            If numRows > 1 Then

                With .Borders(XlBordersIndex.xlInsideHorizontal)
                    .LineStyle = XlLineStyle.xlContinuous
                    .Weight = XlBorderWeight.xlThin
                    .ColorIndex = XlColorIndex.xlColorIndexAutomatic
                End With

            End If
        End With

    End Sub

End Class
