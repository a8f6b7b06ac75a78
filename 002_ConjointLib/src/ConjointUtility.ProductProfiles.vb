' Lays out one product-profile table on a worksheet, starting two blank rows below the design
' range: a title and description, a corner header, a column of attribute names, a row of profile
' labels, and a grid of level text for each profile. Each profile is an ArrayList holding its
' label first, then one level index per attribute, which StudyDesign.getLevels turns into display
' text. The finished table is stored through WriteRangeToHiddenSheet under "existing profiles" or
' "new profiles". When alphaRule is set, a market-share input row is added beneath it with a
' formula that reports how far the entries are from 100, and that row is stored as "alpha range".
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections
Imports System.Drawing
Imports excel = Microsoft.Office.Interop.Excel ' add .net (Microsoft Excel 14.0 Object Library) reference under Projects
Imports System.Windows.Forms

Partial Public Class ConjointUtility
    ''' <summary>
    ''' Build class Product profiles sheet
    ''' </summary>
    ''' <param name="applicationObject"></param>
    ''' <param name="isExisting"></param>
    ''' <param name="isOptimal"></param>
    ''' <param name="ws"></param>
    ''' <param name="designRange"></param>
    ''' <param name="dsgn"></param>
    ''' <param name="prodProfiles"></param>
    ''' <param name="alphaRule"></param>
    ''' <returns></returns>
    Public Shared Function WriteProductProfiles(ByVal applicationObject As Object, ByVal isExisting As Boolean, ByVal isOptimal As Boolean, ByVal ws As Object, ByVal designRange As Object, ByVal dsgn As StudyDesign, ByVal prodProfiles As System.Collections.ArrayList, ByVal alphaRule As Boolean) As excel.Range

        ' These five pieces are joined with the market-share range address between them to build
        ' one IF/SUM/CONCATENATE formula, so each piece must end exactly where the address is
        ' inserted.
        Dim sum_existing_alpha_header1 As String = "=IF(SUM("
        Dim sum_existing_alpha_header2 As String = ")<100,CONCATENATE(100-SUM("
        Dim sum_existing_alpha_header3 As String = "),"" market share points left""),IF(SUM("
        Dim sum_existing_alpha_header4 As String = ")>100,CONCATENATE(""Remove "",SUM("
        Dim sum_existing_alpha_header5 As String = ")-100,"" market share points""),""""))"

        Dim data As Object              ' temp range object
        Dim profile_ctr As Integer
        Dim i, j, profile_no As Integer

        Dim data_range As Object        ' for formatting cell sets
        Dim err As Exception

        ' Offsetting by Rows.Count+2 leaves two empty rows; with a design range in rows 1-5, the
        ' title lands in row 8 of the range's first column.
        data = CType(designRange.Offset(designRange.Rows.Count + 2, 0).Cells(1, 1), excel.Range)

        With data.Font      ' set format for Existing|Optimal|New pp's label
            .Size = 14
            .Italic = True
            .Bold = True
            .ColorIndex = 41
        End With

        ' write # existing prod profiles label

        If (isExisting) Then
            ' Title, description and corner header occupy three stacked cells, so the grid origin
            ' below is Offset(3, 1) from the title.
            data.Value = "Existing Product Profiles"
            data.Offset(1, 0).Value = "Labels and attribute levels for each existing product profile that already exists in the market."
            data.Offset(1, 0).Font.ColorIndex = 48
            data.Offset(1, 0).Font.Bold = True
        Else
            If (isOptimal) Then
                data.Value = "Optimal Product Profiles"
                data.Offset(1, 0).Value = "Labels and attribute levels for each optimal product profile that the software recommends you introduce in this market"
            Else
                data.Value = "New Product Profiles"
                data.Offset(1, 0).Value = "Labels and attribute levels for each new product profile that you consider introducing into this market."
            End If
            data.Offset(1, 0).Font.ColorIndex = 48
            data.Offset(1, 0).Font.Bold = True
        End If

        Dim x As String = "Attributes / "
        If (isExisting) Then
            x = x & "Existing Product Profiles"
        ElseIf (isOptimal) Then
            x = x & "Optimal Product Profiles"
        Else
            x = x & "New Product Profiles"
        End If
        ' This corner cell heads both the attribute-name column (below it) and the profile-label
        ' row (to its right).
        data.Offset(2, 0).Value = x
        data.Offset(2, 0).RowHeight = 30
        data.Offset(2, 0).Font.Bold = True
        data.Offset(2, 0).WrapText = True
        data.Offset(2, 0).VerticalAlignment = excel.Constants.xlCenter

        ' From here on, data is the top-left level cell; attribute names sit at column offset -1
        ' and profile labels at row offset -1.
        data = data.Offset(3, 1)

        ' write attribute names into header
        data_range = ws.Range(data.Offset(-1, -1), data.Offset(dsgn.getNumAttributes - 1, -1))
        ' Shades the corner cell plus one name cell per attribute, giving a grey header column.
        data_range.Interior.ColorIndex = 15
        data_range.Interior.Pattern = excel.XlPattern.xlPatternSolid
        data_range.BorderAround(excel.XlLineStyle.xlContinuous, excel.XlBorderWeight.xlThin)
        ' Inside-border formatting is wrapped in Try so a failure here does not stop the table
        ' from being written.
        Try
            With data_range.Borders(excel.XlBordersIndex.xlInsideHorizontal)
                .LineStyle = excel.XlLineStyle.xlContinuous
                .Weight = excel.XlBorderWeight.xlThin
                .ColorIndex = excel.XlColorIndex.xlColorIndexAutomatic
            End With
        Catch err
        End Try

        ' Initialize the range header with the attribute names.
        For i = 0 To dsgn.getNumAttributes - 1
            ' Names are written as text ("@") so Excel does not reinterpret numeric-looking
            ' attribute names.
            data.Offset(i, -1).Value = dsgn.getAttribute(i)   ' name 
            data.Offset(i, -1).NumberFormat = "@"
            data.Offset(i, -1).WrapText = True
            data.Offset(i, -1).VerticalAlignment = excel.Constants.xlCenter
        Next

        ' use ranges so that the PP tables look right

        data_range = ws.Range(data.Offset(-1, 0), data.Offset(-1, prodProfiles.Count - 1))

        ' This range is the profile-label row, one cell per profile, to the right of the corner
        ' cell.
        data_range.Interior.ColorIndex = 15
        data_range.Interior.Pattern = excel.XlPattern.xlPatternSolid

        data_range.BorderAround(excel.XlLineStyle.xlContinuous, excel.XlBorderWeight.xlThin)
        Try
            With data_range.Borders(excel.XlBordersIndex.xlInsideVertical)
                .LineStyle = excel.XlLineStyle.xlContinuous
                .Weight = excel.XlBorderWeight.xlThin
                .ColorIndex = excel.XlColorIndex.xlColorIndexAutomatic
            End With

        Catch

        End Try

        For i = 0 To prodProfiles.Count - 1
            Dim pp_data As ArrayList = prodProfiles.Item(i)
            ' Width is set on sheet column 3+i (C onward) by absolute position, not relative to
            ' where the grid actually starts.
            CType(ws.Columns(3 + i), excel.Range).ColumnWidth = 20
            data.Offset(-1, i).Value = CStr(pp_data(0))
            ' Label cells are unlocked so profile names stay editable if the sheet is protected.
            data.Offset(-1, i).Locked = False
            data.Offset(-1, i).WrapText = True
            data.Offset(-1, i).NumberFormat = "@"
            data.Offset(-1, i).VerticalAlignment = excel.Constants.xlCenter
            data.Offset(-1, i).Font.Bold = True
        Next

        data_range = ws.Range(data.Offset(0, -1), data.Offset(dsgn.getNumAttributes - 1, -1))

        ' Only the attribute-name column gets the 30-point row height, which applies to the whole
        ' row.
        data_range.RowHeight = 30
        For j = 0 To prodProfiles.Count - 1
            Dim this_profile As ArrayList = prodProfiles.Item(j)

            ' Element 0 is the label, so element k (k ≥ 1) is the level index for attribute k-1; a
            ' profile {"P1", 2, 0} writes getLevels(0,2) in the first row and getLevels(1,0) in
            ' the second.
            For profile_ctr = 1 To this_profile.Count - 1
                profile_no = this_profile(profile_ctr)
                data.Offset(profile_ctr - 1, j).Value = dsgn.getLevels(profile_ctr - 1, profile_no)
                data.Offset(profile_ctr - 1, j).WrapText = True
                data.Offset(profile_ctr - 1, j).NumberFormat = "@"
                data.Offset(profile_ctr - 1, j).VerticalAlignment = excel.Constants.xlCenter
            Next
        Next

        ' The level grid alone: attributes as rows, profiles as columns.
        data_range = ws.Range(data, data.Offset(dsgn.getNumAttributes - 1, prodProfiles.Count - 1))

        data_range.BorderAround(excel.XlLineStyle.xlContinuous, excel.XlBorderWeight.xlThin)
        Try
            With data_range.Borders(excel.XlBordersIndex.xlInsideVertical)
                .LineStyle = excel.XlLineStyle.xlContinuous
                .Weight = excel.XlBorderWeight.xlThin
                .ColorIndex = excel.XlColorIndex.xlColorIndexAutomatic
            End With
        Catch
        End Try

        Try
            With data_range.Borders(excel.XlBordersIndex.xlInsideHorizontal)
                .LineStyle = excel.XlLineStyle.xlContinuous
                .Weight = excel.XlBorderWeight.xlThin
                .ColorIndex = excel.XlColorIndex.xlColorIndexAutomatic
            End With
        Catch

        End Try

        data = CType(data_range.Offset(data_range.Rows.Count + 2, 0).Cells(1, 0), excel.Range)

        ' Extending from Offset(-1,-1) pulls in the header row and the name column, so the dashed
        ' outline and the hidden-sheet copy cover the whole table.
        data_range = ws.Range(data_range.Offset(-1, -1), data_range)

        data_range.BorderAround(excel.XlLineStyle.xlDash, excel.XlBorderWeight.xlMedium)

        ' Optimal profiles are not distinguished here; they are stored under "new profiles" like
        ' new ones.
        If (isExisting) Then
            WriteRangeToHiddenSheet(applicationObject.ActiveWorkbook, "existing profiles", data_range)
        Else
            WriteRangeToHiddenSheet(applicationObject.ActiveWorkbook, "new profiles", data_range)
        End If

        Dim alphaf_range As String
        Dim alphal_range As String
        Dim range_ As String

        If (alphaRule) Then
            ' The row directly beneath the table spans the name column plus one cell per profile;
            ' with 3 profiles that is 4 cells.
            data = ws.Range(CType(data_range.Offset(data_range.Rows.Count, 0).Cells(1, 1), excel.Range), CType(data_range.Offset(data_range.Rows.Count, 0).Cells(1, prodProfiles.Count + 1), excel.Range))

            data.RowHeight = 30
            data.WrapText = True
            data.VerticalAlignment = excel.Constants.xlCenter
            data.Cells(1, 1).Interior.ColorIndex = 15
            data.Cells(1, 1).Interior.Pattern = excel.XlPattern.xlPatternSolid
            data.Cells(1, 1).NumberFormat = "@"
            data.Cells(1, 1).Value2 = "Market Share"

            ' Only the first profile cell gets the placeholder text; SUM ignores text, so it does
            ' not count until replaced by a number.
            data.Cells(1, 2).Value2 = "Enter market share here (0-100)"

            data.BorderAround(excel.XlLineStyle.xlContinuous, excel.XlBorderWeight.xlThin)
            Try
                With data.Borders(excel.XlBordersIndex.xlInsideVertical)
                    .LineStyle = excel.XlLineStyle.xlContinuous
                    .Weight = excel.XlBorderWeight.xlThin
                    .ColorIndex = excel.XlColorIndex.xlColorIndexAutomatic
                End With
            Catch

            End Try
            Try
                With data.Borders(excel.XlBordersIndex.xlInsideHorizontal)
                    .LineStyle = excel.XlLineStyle.xlContinuous
                    .Weight = excel.XlBorderWeight.xlThin
                    .ColorIndex = excel.XlColorIndex.xlColorIndexAutomatic
                End With
            Catch

            End Try

            data.BorderAround(excel.XlLineStyle.xlDash, excel.XlBorderWeight.xlMedium)

            ' write alpha range
            alphaf_range = ColNumToChar(CInt(data.Column)) & data.Row.ToString
            alphal_range = ColNumToChar(CInt(data.Column + data.Columns.Count - 1)) & (data.Row + data.Rows.Count - 1).ToString
            range_ = alphaf_range & ":" & alphal_range

            ' The formula goes in the cell just right of the row, in red. Entries 40 and 30 give
            ' "30 market share points left", 70 and 50 give "Remove 20 market share points", and
            ' exactly 100 shows an empty string.
            data.Cells(1, prodProfiles.Count + 2).Font.ColorIndex = 3
            data.Cells(1, prodProfiles.Count + 2).Value2 = sum_existing_alpha_header1 & range_ & sum_existing_alpha_header2 & range_ & sum_existing_alpha_header3 & range_ & sum_existing_alpha_header4 & range_ & sum_existing_alpha_header5

            ' Stores the full market-share row, label cell included, so other code can locate the
            ' share inputs.
            WriteRangeToHiddenSheet(applicationObject.ActiveWorkbook, "alpha range", data)

            ' return range to set widths so that text is visible
            data_range = ws.Range(data_range.Offset(0, 0), data)

        End If

        ' Without alphaRule this is the table including headers; with it, the range also reaches
        ' down to the market-share row, so callers can size columns over everything written.
        Return data_range
    End Function
End Class
