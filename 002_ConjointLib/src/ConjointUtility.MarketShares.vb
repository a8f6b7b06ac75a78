' Writes a formatted market-share simulation table into an Excel worksheet just below a design
' range, then returns the finished range. The one shared function first lays out a title block, a
' shaded row-label column and a shaded header row. It then fills one data row per scenario:
' optional actual shares, predicted shares for the existing profiles, and one row for each new
' profile, taken from marketShares. When iprf = 1 and there are new profiles, two revenue columns
' follow the new-profile column. Share inputs are percentages, so they are divided by 100 for
' percent formatting, and the completed table is handed to WriteRangeToHiddenSheet.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Math
Imports Microsoft.Office.Interop

Partial Public Class ConjointUtility

    ''' <summary>
    ''' existingProfileNames and newProfileNames are zero-based. newProfileNames is read only when
    ''' hasNewProfiles is set, and actualMarketShares only when hasActualMarketShares is set. The
    ''' returned range covers the data block plus its header row and label column.
    ''' </summary>
    Public Shared Function WriteMarketShares(ByVal applicationObject As Object, ByVal ws As Excel.Worksheet, ByVal designRange As Excel.Range, ByVal dsgn As StudyDesign, ByVal ityp As Integer, ByVal iprf As Integer, ByVal existingProfileNames() As String, ByVal hasNewProfiles As Boolean, ByVal isOptimal As Boolean, ByVal newProfileNames() As String, ByVal hasActualMarketShares As Boolean, ByVal actualMarketShares() As Single, ByVal existingMarketShares(,) As Double, ByVal marketShares(,) As Double, ByVal optimizeFactor As Boolean) As Excel.Range
        ' writes existing and new market shares

        Dim rng, dest As Object
        Dim sTitle As String
        Dim istr, istr2, istr3, irw, icl, ip, ipn, ipn2 As Integer
        Dim hasExisting, hasExistingRev, hasOptRevTitle As Boolean
        Dim irwRev, iclRev, irwProj, iclProj, jcl, nlast As Integer

        ' begin formatting 
        dest = designRange.Offset(designRange.Rows.Count + 2, 1).Cells(1, 1)
        With dest.Font
            .Size = 14
            .Italic = True
            .Bold = True
            .ColorIndex = 41
        End With

        ' note on what market shares represent
        If ((iprf = 1) And hasNewProfiles) Then
            dest.Value = "Market Share and Revenue Simulations"
            sTitle = "Market share and revenue simulations for different scenarios, using "
        Else
            dest.Value = "Market Share Simulations"
            sTitle = "Market share predictions for different scenarios, using "
        End If
        ' Values of ityp outside 0 to 3 leave the subtitle ending in "using " with no rule named.
        If (ityp = 0) Then
            sTitle += "the First-Choice Rule."
        ElseIf (ityp = 1) Then
            sTitle += "the Share of Preference Rule."
        ElseIf (ityp = 2) Then
            sTitle += "the Logit Rule."
        ElseIf (ityp = 3) Then
            sTitle += "the Alpha Rule."
        End If

        dest.ColumnWidth = 25
        dest.Offset(1, 0).Value = sTitle

        dest.Offset(1, 0).Font.ColorIndex = 48

        dest.Offset(1, 0).Font.Bold = True

        dest.Offset(2, 0).Value = "Scenario / Product profiles"
        dest.Offset(2, 0).RowHeight = 30
        dest.Offset(2, 0).Font.Bold = True
        dest.Offset(2, 0).WrapText = True
        dest.Offset(2, 0).VerticalAlignment = Excel.Constants.xlCenter
        ' dest now moves to the first data cell, three rows below the title and one column right.
        ' Every later offset is relative to this cell, so row labels sit at column -1 and headers
        ' at row -1.
        dest = dest.Offset(3, 1)

        ' irwProj counts the data rows: one predicted row, one more for actual shares, and one per
        ' new profile. For example, actual shares plus two new profiles gives 1 + 1 + 2 = 4 rows.
        irwProj = 1
        If (hasActualMarketShares) Then
            irwProj += 1
        End If
        If (hasNewProfiles) Then
            irwProj += UBound(newProfileNames) + 1
        End If
        ' The label column is shaded from the header row (offset -1) down to the last data row
        ' (irwProj - 1).
        rng = ws.Range(dest.Offset(-1, -1), dest.Offset(irwProj - 1, -1))
        rng.Interior.ColorIndex = 15
        rng.Interior.Pattern = Excel.XlPattern.xlPatternSolid
        ' do left boundary
        rng.BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
        ' do horiz/vertical interior
        Try
            With rng.Borders(Excel.XlBordersIndex.xlInsideHorizontal)
                .LineStyle = Excel.XlLineStyle.xlContinuous
                .Weight = Excel.XlBorderWeight.xlThin
                .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
            End With
        Catch ex As Exception
        End Try

        ' market share row labels
        icl = 0
        If (hasActualMarketShares) Then
            dest.Offset(icl, -1).Value = "Actual market shares"
            dest.Offset(icl, -1).NumberFormat = "@"
            dest.Offset(icl, -1).WrapText = True
            dest.Offset(icl, -1).VerticalAlignment = Excel.Constants.xlCenter
            icl += 1
        End If
        dest.Offset(icl, -1).Value = "Predicted market shares"
        dest.Offset(icl, -1).NumberFormat = "@"
        dest.Offset(icl, -1).WrapText = True
        dest.Offset(icl, -1).VerticalAlignment = Excel.Constants.xlCenter
        icl += 1
        If (hasNewProfiles) Then
            For istr = 0 To UBound(newProfileNames)
                dest.Offset(icl + istr, -1).Value = "...with " & newProfileNames(istr)
                dest.Offset(icl + istr, -1).NumberFormat = "@"
                dest.Offset(icl + istr, -1).WrapText = True
                dest.Offset(icl + istr, -1).VerticalAlignment = Excel.Constants.xlCenter
            Next
        End If


        ' iclProj counts the data columns: one per existing profile, one for the new profile, and
        ' two revenue columns when iprf = 1. With three existing profiles (UBound 2), new profiles
        ' and iprf = 1, that is 3 + 1 + 2 = 6.
        If (hasNewProfiles) Then
            iclProj = UBound(existingProfileNames) + 1 + 1
            If (iprf = 1) Then
                iclProj += 2
            End If
        Else
            iclProj = UBound(existingProfileNames) + 1
        End If


        ' do top boundary
        rng = ws.Range(dest.Offset(-1, 0), dest.Offset(-1, iclProj - 1))
        rng.Interior.ColorIndex = 15
        rng.Interior.Pattern = Excel.XlPattern.xlPatternSolid
        rng.BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
        ' do horiz/vert inner boundary
        Try
            With rng.Borders(Excel.XlBordersIndex.xlInsideVertical)
                .LineStyle = Excel.XlLineStyle.xlContinuous
                .Weight = Excel.XlBorderWeight.xlThin
                .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
            End With
        Catch ex As Exception
        End Try

        ' These flags hand out the titles of the extra columns in order: share, then revenue per
        ' unit, then weighted revenue. Each flag is cleared once used, so the next column past the
        ' existing profiles gets the next title.
        If (hasNewProfiles) Then
            hasExisting = True
            If (iprf = 1) Then
                hasExistingRev = True
                hasOptRevTitle = True
            End If
        End If
        ' The loop runs through iclProj inclusive. A column past the existing profiles gets a
        ' title only while a flag remains set, but every column that passes the test below still
        ' gets the header styling.
        For icl = 0 To iclProj
            If ((icl <= UBound(existingProfileNames)) Or hasNewProfiles Or ((iprf = 1) And isOptimal And (Not optimizeFactor))) Then

                ' do column header/width
                ws.Columns(3 + icl).ColumnWidth = 20
                ' check for 'new profile' titles
                If (icl > UBound(existingProfileNames)) Then

                    If (hasExisting) Then
                        If (isOptimal) Then
                            dest.Offset(-1, icl).Value = "Market Share of Optimal Product Profile"
                        Else
                            dest.Offset(-1, icl).Value = "New Product Profile"
                        End If
                        hasExisting = False
                    ElseIf (hasExistingRev) Then
                        If (isOptimal) Then
                            dest.Offset(-1, icl).Value = "Revenue per Unit of Optimal Product"
                        Else
                            dest.offset(-1, icl).Value = "Revenue per Unit of New Product"
                        End If
                        hasExistingRev = False
                    ElseIf (hasOptRevTitle) Then
                        dest.Offset(-1, icl).Value = "Revenue Weighted by Market Share"
                        hasOptRevTitle = False
                    End If

                Else
                    dest.Offset(-1, icl).Value = existingProfileNames(icl)
                End If

                ' set style
                dest.Offset(-1, icl).Locked = False
                dest.Offset(-1, icl).WrapText = True
                dest.Offset(-1, icl).NumberFormat = "@"
                dest.Offset(-1, icl).VerticalAlignment = Excel.Constants.xlCenter
                dest.Offset(-1, icl).Font.Bold = True

            End If

        Next

        ' set market shares in table
        If hasActualMarketShares Then
            hasExisting = True
        Else
            hasExisting = False
        End If
        hasExistingRev = True
        irw = 0
        ' Cells on dest is 1-based, so Cells(r, c) equals Offset(r - 1, c - 1). In the example
        ' with iclProj = 6, nlast = 4 maps to offset column 3 (new-profile share), iclRev = 5 to
        ' offset 4 (revenue per unit) and irwRev = 6 to offset 5 (weighted revenue).
        nlast = iclProj
        If (hasNewProfiles And iprf = 1) Then
            nlast -= 2
            iclRev = iclProj - 1
            irwRev = iclProj
        End If
        For istr = 0 To irwProj - 1

            If (hasExisting) Then
                ' Actual shares are stored as percentages, so a value of 25 is divided to 0.25 and
                ' displays as 25% under "#0%".
                For istr2 = 0 To UBound(actualMarketShares)
                    dest.Offset(istr, istr2).Value2 = actualMarketShares(istr2) / 100.0
                    dest.Offset(istr, istr2).NumberFormat = "#0%"
                    dest.Offset(istr, istr2).VerticalAlignment = Excel.Constants.xlCenter
                Next
                ' Neither the actual row nor the predicted existing row has values in the
                ' new-profile or revenue columns, so those cells are filled with grey "n/a".
                If hasNewProfiles Then
                    dest.Cells(istr + 1, nlast).NumberFormat = "@"
                    dest.Cells(istr + 1, nlast).Value2 = "n/a"
                    dest.Cells(istr + 1, nlast).Interior.ColorIndex = 15
                    dest.Cells(istr + 1, nlast).Interior.Pattern = Excel.XlPattern.xlPatternSolid
                    dest.Cells(istr + 1, nlast).HorizontalAlignment = Excel.Constants.xlCenter
                    If (iprf = 1) Then
                        dest.Cells(istr + 1, iclRev).NumberFormat = "@"
                        dest.Cells(istr + 1, iclRev).Value2 = "n/a"
                        dest.Cells(istr + 1, iclRev).Interior.ColorIndex = 15
                        dest.Cells(istr + 1, iclRev).Interior.Pattern = Excel.XlPattern.xlPatternSolid
                        dest.Cells(istr + 1, iclRev).HorizontalAlignment = Excel.Constants.xlCenter
                        dest.Cells(istr + 1, irwRev).NumberFormat = "@"
                        dest.Cells(istr + 1, irwRev).Value2 = "n/a"
                        dest.Cells(istr + 1, irwRev).Interior.ColorIndex = 15
                        dest.Cells(istr + 1, irwRev).Interior.Pattern = Excel.XlPattern.xlPatternSolid
                        dest.Cells(istr + 1, irwRev).HorizontalAlignment = Excel.Constants.xlCenter
                    End If
                End If
                hasExisting = False
            ElseIf (hasExistingRev) Then
                ' Setting ip = 1 skips column 0 of existingMarketShares. The loop reads columns 1
                ' to UBound - 1, or two fewer when iprf = 1. For example, with UBound 5 and iprf =
                ' 1, istr3 = 5 - 1 - 2 = 2, so columns 1 to 3 fill offsets 0 to 2.
                ip = 1
                istr3 = UBound(existingMarketShares, 2) - 1
                If (iprf = 1) Then
                    istr3 -= 2
                End If
                For istr2 = 0 To istr3
                    dest.Offset(istr, istr2).Value2 = existingMarketShares(0, istr2 + ip) / 100
                    dest.Offset(istr, istr2).NumberFormat = "#0%"
                    dest.Offset(istr, istr2).VerticalAlignment = Excel.Constants.xlCenter
                Next
                If hasNewProfiles Then
                    dest.Cells(istr + 1, nlast).NumberFormat = "@"
                    dest.Cells(istr + 1, nlast).Value2 = "n/a"
                    dest.Cells(istr + 1, nlast).Interior.ColorIndex = 15
                    dest.Cells(istr + 1, nlast).Interior.Pattern = Excel.XlPattern.xlPatternSolid
                    dest.Cells(istr + 1, nlast).HorizontalAlignment = Excel.Constants.xlCenter
                    If (iprf = 1) Then
                        dest.Cells(istr + 1, iclRev).NumberFormat = "@"
                        dest.Cells(istr + 1, iclRev).Value2 = "n/a"
                        dest.Cells(istr + 1, iclRev).Interior.ColorIndex = 15
                        dest.Cells(istr + 1, iclRev).Interior.Pattern = Excel.XlPattern.xlPatternSolid
                        dest.Cells(istr + 1, iclRev).HorizontalAlignment = Excel.Constants.xlCenter
                        dest.Cells(istr + 1, irwRev).NumberFormat = "@"
                        dest.Cells(istr + 1, irwRev).Value2 = "n/a"
                        dest.Cells(istr + 1, irwRev).Interior.ColorIndex = 15
                        dest.Cells(istr + 1, irwRev).Interior.Pattern = Excel.XlPattern.xlPatternSolid
                        dest.Cells(istr + 1, irwRev).HorizontalAlignment = Excel.Constants.xlCenter
                    End If
                End If
                hasExistingRev = False
            Else
                ' Each new-profile row reads row irw of marketShares. Columns from 1 onward hold
                ' the existing profiles' shares under that scenario, and column 0 holds the new
                ' profile's own share. The bound jcl comes from existingMarketShares.
                ipn = 0
                ipn2 = 1
                jcl = UBound(existingMarketShares, 2) - 1
                For istr2 = 0 To jcl
                    dest.Offset(istr, istr2).Value2 = marketShares(irw, istr2 + ipn2) / 100
                    dest.Offset(istr, istr2).NumberFormat = "#0%"
                    dest.Offset(istr, istr2).VerticalAlignment = Excel.Constants.xlCenter
                Next
                ' format projected rev and weighted projection
                If hasNewProfiles Then
                    dest.Cells(istr + 1, nlast).Value2 = marketShares(irw, ipn) / 100
                    dest.Cells(istr + 1, nlast).NumberFormat = "#0%"
                    ' When an optimal profile is shown without factor optimisation and iprf = 1,
                    ' the colour 36 highlight is placed on the weighted-revenue cell below instead
                    ' of on the share cell.
                    If (Not optimizeFactor) And (iprf = 1) And isOptimal Then
                        ' optimal profile separately designated
                    Else
                        dest.Cells(istr + 1, nlast).Interior.ColorIndex = 36
                    End If
                    dest.Cells(istr + 1, nlast).Interior.Pattern = Excel.XlPattern.xlPatternSolid
                    dest.Cells(istr + 1, nlast).HorizontalAlignment = Excel.Constants.xlCenter
                End If
                If (iprf = 1) Then
                    ' The second-to-last column of marketShares is written unchanged as revenue
                    ' per unit. The last column is divided by 100 and written one column further
                    ' right as revenue weighted by market share, and both cells use the "#0"
                    ' format.
                    dest.Cells(istr + 1, iclRev).Value2 = marketShares(irw, UBound(marketShares, 2) - 1)
                    dest.Cells(istr + 1, iclRev).NumberFormat = "#0"
                    dest.Cells(istr + 1, iclRev).VerticalAlignment = Excel.Constants.xlCenter
                    dest.Cells(istr + 1, iclRev).HorizontalAlignment = Excel.Constants.xlCenter
                    dest.Cells(istr + 1, iclRev + 1).Value2 = marketShares(irw, UBound(marketShares, 2)) / 100
                    If (Not optimizeFactor) And isOptimal Then
                        dest.Cells(istr + 1, iclRev + 1).Interior.ColorIndex = 36
                    End If
                    dest.Cells(istr + 1, iclRev + 1).NumberFormat = "#0"
                    dest.Cells(istr + 1, iclRev + 1).VerticalAlignment = Excel.Constants.xlCenter
                    dest.Cells(istr + 1, iclRev + 1).HorizontalAlignment = Excel.Constants.xlCenter
                End If
                ' irw advances only on new-profile rows, so row 0 of marketShares always feeds the
                ' first new profile, whatever rows precede it in the sheet.
                irw += 1
            End If

        Next

        ' This range covers the data cells only, irwProj rows by iclProj columns, and receives the
        ' inner grid lines.
        rng = ws.Range(dest, dest.Offset(irwProj - 1, iclProj - 1))
        rng.BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
        Try
            With rng.Borders(Excel.XlBordersIndex.xlInsideVertical)
                .LineStyle = Excel.XlLineStyle.xlContinuous
                .Weight = Excel.XlBorderWeight.xlThin
                .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
            End With
        Catch ex As Exception
        End Try
        Try
            With rng.Borders(Excel.XlBordersIndex.xlInsideHorizontal)
                .LineStyle = Excel.XlLineStyle.xlContinuous
                .Weight = Excel.XlBorderWeight.xlThin
                .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
            End With
        Catch ex As Exception
        End Try

        ' dest is repositioned two rows below the data block, relative to the table's bottom.
        dest = rng.Offset(rng.Rows.Count + 2, 0).Cells(1, 0)
        ' The range is widened one row up and one column left to take in the header row and row
        ' labels. This widened range gets the dashed outline, is passed on to the hidden sheet and
        ' is returned.
        rng = ws.Range(rng.Offset(-1, -1), rng)
        rng.BorderAround(Excel.XlLineStyle.xlDash, Excel.XlBorderWeight.xlMedium)


        ' The completed table range is passed to WriteRangeToHiddenSheet together with the active
        ' workbook and the sheet name "analysis results".
        Call WriteRangeToHiddenSheet(applicationObject.ActiveWorkbook, "analysis results", rng)

        Return rng


    End Function

End Class
