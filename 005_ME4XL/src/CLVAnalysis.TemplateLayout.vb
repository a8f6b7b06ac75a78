' Lays out the CLV input template on the worksheet in _wksCLVTmpl, anchored at B2: a segment
' description table, then, a few rows lower, a transition matrix. FormatTemplate moves down the
' sheet with the shared _iRow/_iCol cursor. It writes titles and notes through SetCell, shades and
' borders the header bands, and fills column headers from _sColHeaders and _sRowHeaderAddress,
' while AddSegmentsText writes the segment row labels. Each table has _iSegments + 1 data rows.
' Once a table is built, its sheet-qualified data address is stored in CLVPref, and a timestamped
' Trace line marks each step.
Imports MEXLgui.Core
Imports PLUSManaged.Messages
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports PLUS.CLVs
Imports PLUS.SegEstimate
Imports PLUS

Partial Public Class CLVAnalysis
#Region "Private methods"

  ''' <summary>
  ''' The cursor starts at 0,0 so every Offset is relative to the anchor cell. _iRow advances as
  ''' rows are written and feeds every range that follows, so reordering these steps shifts the
  ''' whole layout.
  ''' </summary>
  Private Sub FormatTemplate()
    _iRow = 0
    _iCol = 0
    Dim msg As String = "    Starting to write actual template"
    Trace.WriteLine(msg & Now.ToString("H:mm:ss:ffff"))
    Trace.Flush()

    _rngTmpl = _wksCLVTmpl.Range("B2")

    ' Segment Description and the matrix and labels
    msg = "       Creating Segment Description "
    Trace.WriteLine(msg & Now.ToString("H:mm:ss:ffff"))
    Trace.Flush()

    ' Title row of the first table, at offset 0 (B2).
    SetCell(_rngTmpl.Offset(_iRow, _iCol), "Segment Description", 14, True, True, 41, False, False)

    ' A single segment gets one note line and several segments get two. With the title in B2, the
    ' header row lands in B4 in the first case and in B5 in the second.
    If _iSegments = 1 Then
      Dim LabelText_StringValue = "Number of customers currently in each segment, gross margins generated per period by an active customer in that segment, and marketing costs."
      _iRow += 1

      SetCell(_rngTmpl.Offset(_iRow, _iCol), LabelText_StringValue, 10, True)
    Else
      Dim LabelText_StringValue = "Segment labels and number of customers currently in each segment."
      _iRow += 1

      SetCell(_rngTmpl.Offset(_iRow, _iCol), LabelText_StringValue, 10, True)

      LabelText_StringValue = "Gross margins relate to current period, while marketing costs are anticipated expenses for next period based on current segment membership."
      _iRow += 1

      SetCell(_rngTmpl.Offset(_iRow, _iCol), LabelText_StringValue, 10, True)
    End If

    _iRow += 1
    ' The label column is widened to 20. Data columns are set to 10 further down.
    _wksCLVTmpl.Columns(_rngTmpl.Column).ColumnWidth = 20
    SetCell(_rngTmpl.Offset(_iRow, _iCol), "Segments / Segment description", 10, True, , 0, , True)


    ' format the segment definitions 
    msg = "       formatting Row headings "
    Trace.WriteLine(msg & Now.ToString("H:mm:ss:ffff"))
    Trace.Flush()
    ' The row-heading band covers the header row plus _iSegments + 1 data rows, so _iSegments + 2
    ' cells. With 3 segments and the header in B5, that is B5:B9.
    Dim rngRowHead As Excel.Range
    rngRowHead = _wksCLVTmpl.Range( _
              _rngTmpl.Offset(_iRow, _iCol), _
              _rngTmpl.Offset(_iRow + _iSegments + 1, _iCol))

    msg = "       formatting Row headings for " & rngRowHead.Address(ReferenceStyle:=Excel.XlReferenceStyle.xlA1).ToString & " " & Now.ToString("H:mm:ss:ffff")
    Trace.WriteLine(msg)
    Trace.Flush()

    With rngRowHead
      .Interior.ColorIndex = 15
      .Interior.Pattern = Excel.XlPattern.xlPatternSolid

      .BorderAround( _
          Excel.XlLineStyle.xlContinuous, _
          Excel.XlBorderWeight.xlThin, _
          Excel.XlColorIndex.xlColorIndexAutomatic)

      ' Set inside cell borders unless the column or row is a single cell.
      If .Columns.Count > 1 Or .Rows.Count > 1 Then
        With .Borders(Excel.XlBordersIndex.xlInsideHorizontal)
          .LineStyle = Excel.XlLineStyle.xlContinuous
          .Weight = Excel.XlBorderWeight.xlThin
          .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
        End With
      End If
    End With

    msg = "       formated Row headings for " & rngRowHead.Address(ReferenceStyle:=Excel.XlReferenceStyle.xlA1).ToString & " " & Now.ToString("H:mm:ss:ffff")
    Trace.WriteLine(msg)
    Trace.Flush()

    msg = "       adding row heading text  " & Now.ToString("H:mm:ss:ffff")
    Trace.WriteLine(msg)
    Trace.Flush()

    ' _iRow still points at the header row here and is not advanced, so the column-heading band
    ' built next shares that row.
    AddSegmentsText(_wksCLVTmpl, _rngTmpl)  ' row headers

    ' The band starts at the corner cell and spans one extra cell per _sColHeaders entry, since
    ' GetLength(0) is the count. With 3 headers on row 5 it covers B5:E5.
    rngRowHead = _wksCLVTmpl.Range( _
              _rngTmpl.Offset(_iRow, _iCol), _
              _rngTmpl.Offset(_iRow, _iCol + _sColHeaders.GetLength(0)))

    ' format the column headings
    msg = "       formatting Column headings for " & rngRowHead.Address(ReferenceStyle:=Excel.XlReferenceStyle.xlA1).ToString & " " & Now.ToString("H:mm:ss:ffff")
    Trace.WriteLine(msg)
    Trace.Flush()

    With rngRowHead
      .Interior.ColorIndex = 15
      .Interior.Pattern = Excel.XlPattern.xlPatternSolid

      .BorderAround( _
          Excel.XlLineStyle.xlContinuous, _
          Excel.XlBorderWeight.xlThin, _
          Excel.XlColorIndex.xlColorIndexAutomatic)

      ' Set inside cell borders unless the column or row is a single cell.
      If .Columns.Count > 1 Or .Rows.Count > 1 Then
        With .Borders(Excel.XlBordersIndex.xlInsideVertical)
          .LineStyle = Excel.XlLineStyle.xlContinuous
          .Weight = Excel.XlBorderWeight.xlThin
          .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
        End With
      End If
    End With
    msg = "       formated Column headings for " & rngRowHead.Address(ReferenceStyle:=Excel.XlReferenceStyle.xlA1).ToString & " " & Now.ToString("H:mm:ss:ffff")
    Trace.WriteLine(msg)
    Trace.Flush()

    msg = "       adding Column headings text " & Now.ToString("H:mm:ss:ffff")
    Trace.WriteLine(msg)
    Trace.Flush()

    ' Header i goes to column i + 1, which leaves the label column free, and each header column is
    ' set to width 10.
    For i As Integer = 0 To _sColHeaders.GetUpperBound(0)
      _wksCLVTmpl.Columns((_rngTmpl.Offset(_iRow, _iCol + (i + 1))).Column).ColumnWidth = 10
      SetCell(_rngTmpl.Offset(_iRow, _iCol + (i + 1)), _sColHeaders.GetValue(i), 10, True, , 0, , True, Excel.XlHAlign.xlHAlignCenter)
    Next i
    msg = "       added Column headings text " & Now.ToString("H:mm:ss:ffff")
    Trace.WriteLine(msg)
    Trace.Flush()


    'format the entire data as a GOOD CELL
    FormatDataArea( _
              _wksCLVTmpl.Range( _
              _rngTmpl.Offset(_iRow + 1, _iCol + 1), _
              _rngTmpl.Offset(_iRow + (_iSegments + 1), _iCol + _sColHeaders.GetLength(0))))

    ' The data block is first styled by FormatDataArea. Then the first data column gets 0 in every
    ' row, centred with general format.
    SetCell(_wksCLVTmpl.Range( _
              _rngTmpl.Offset(_iRow + 1, _iCol + 1), _
              _rngTmpl.Offset(_iRow + (_iSegments + 1), _iCol + 1)), 0, _
          10, False, False, 0, , True, Excel.XlHAlign.xlHAlignCenter)

    ' The second and third data columns get 0 with a whole-dollar currency format. These two
    ' columns are fixed by position, not by the number of headers.
    SetCell(_wksCLVTmpl.Range( _
              _rngTmpl.Offset(_iRow + 1, _iCol + 2), _
              _rngTmpl.Offset(_iRow + (_iSegments + 1), _iCol + 3)), 0, _
          10, False, False, 0, , True, Excel.XlHAlign.xlHAlignCenter, , "$#,##0")

    ' Unlike the shaded bands, this dashed border also takes in the row-label column of the data
    ' rows.
    _wksCLVTmpl.Range( _
          _rngTmpl.Offset(_iRow + 1, _iCol), _
          _rngTmpl.Offset(_iRow + (_iSegments + 1), _iCol + _sColHeaders.GetLength(0))). _
          BorderAround(Excel.XlLineStyle.xlDash, Excel.XlBorderWeight.xlMedium)

    CLVPref.NoOfSegments = _iSegments
    ' The stored string is two single quotes, the sheet name, a quote and "!", followed by the
    ' range's default Address, which is absolute (with $ signs).
    CLVPref.SegmentDescriptionCellRange = "''" & _wksCLVTmpl.Name & "'!" & _
    _wksCLVTmpl.Range(_rngTmpl.Offset(_iRow + 1, _iCol), _
    _rngTmpl.Offset(_iRow + (_iSegments + 1), _iCol + _sColHeaders.GetLength(0))).Address

    ' TRANSITION MATRIX

    _iRow += _iSegments + 1 + 3

    ' The cursor was just moved by _iSegments + 4. That lands on the last data row and then 3 rows
    ' past it. With the header in row 5 and 3 segments (data in rows 6 to 9), the new title sits
    ' in row 12, leaving rows 10 and 11 blank.
    msg = "       Creating Transition Matrix " & Now.ToString("H:mm:ss:ffff")
    Trace.WriteLine(msg)
    Trace.Flush()

    SetCell(_rngTmpl.Offset(_iRow, _iCol), "Transition Matrix", 14, True, True, 41, False, False)

    _iRow += 1
    SetCell(_rngTmpl.Offset(_iRow, _iCol), "Transition probabilities of customers from one segment to another across periods.", 10, True)
    _iRow += 1
    SetCell(_rngTmpl.Offset(_iRow, _iCol), "Each line sums up to 100%.", 10, True)
    _iRow += 1
    SetCell(_rngTmpl.Offset(_iRow, _iCol), "The very last segment represents customers who are assumed to be lost forever.", 10, True)

    _iRow += 1
    ' Corner cell of the matrix. Rows are read as the last period and columns as the next period.
    SetCell(_rngTmpl.Offset(_iRow, _iCol), "Last period / Next period", 10, True, , 0, , True)

    ' format the segment definitions 
    msg = "       formatting Row headings " & Now.ToString("H:mm:ss:ffff")
    Trace.WriteLine(msg)
    Trace.Flush()
    ' The row-heading band has the same shape as in the first table: header plus _iSegments + 1
    ' rows.
    rngRowHead = _wksCLVTmpl.Range( _
              _rngTmpl.Offset(_iRow, _iCol), _
              _rngTmpl.Offset(_iRow + _iSegments + 1, _iCol))

    msg = "       formatting Row headings for " & rngRowHead.Address(ReferenceStyle:=Excel.XlReferenceStyle.xlA1).ToString & " " & Now.ToString("H:mm:ss:ffff")
    Trace.WriteLine(msg)
    Trace.Flush()

    With rngRowHead
      .Interior.ColorIndex = 15
      .Interior.Pattern = Excel.XlPattern.xlPatternSolid

      .BorderAround( _
          Excel.XlLineStyle.xlContinuous, _
          Excel.XlBorderWeight.xlThin, _
          Excel.XlColorIndex.xlColorIndexAutomatic)

      ' Set inside cell borders unless the column or row is a single cell.
      If .Columns.Count > 1 Or .Rows.Count > 1 Then
        With .Borders(Excel.XlBordersIndex.xlInsideHorizontal)
          .LineStyle = Excel.XlLineStyle.xlContinuous
          .Weight = Excel.XlBorderWeight.xlThin
          .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
        End With
      End If
    End With

    msg = "       formated Row headings for " & rngRowHead.Address(ReferenceStyle:=Excel.XlReferenceStyle.xlA1).ToString & " " & Now.ToString("H:mm:ss:ffff")
    Trace.WriteLine(msg)
    Trace.Flush()

    msg = "       adding row heading text  " & Now.ToString("H:mm:ss:ffff")
    Trace.WriteLine(msg)
    Trace.Flush()

    ' Same row-label writer, called with a third argument of True. The cursor is again left on the
    ' header row.
    AddSegmentsText(_wksCLVTmpl, _rngTmpl, True)  ' row headers

    ' The column-heading band spans one cell per _sRowHeaderAddress entry, starting at the corner
    ' cell.
    rngRowHead = _wksCLVTmpl.Range( _
              _rngTmpl.Offset(_iRow, _iCol), _
              _rngTmpl.Offset(_iRow, _iCol + _sRowHeaderAddress.GetLength(0)))

    ' format the column headings
    msg = "       formatting Column headings for " & rngRowHead.Address(ReferenceStyle:=Excel.XlReferenceStyle.xlA1).ToString & " " & Now.ToString("H:mm:ss:ffff")
    Trace.WriteLine(msg)
    Trace.Flush()

    With rngRowHead
      .Interior.ColorIndex = 15
      .Interior.Pattern = Excel.XlPattern.xlPatternSolid

      .BorderAround( _
          Excel.XlLineStyle.xlContinuous, _
          Excel.XlBorderWeight.xlThin, _
          Excel.XlColorIndex.xlColorIndexAutomatic)

      ' Set inside cell borders unless the column or row is a single cell.
      If .Columns.Count > 1 Or .Rows.Count > 1 Then
        With .Borders(Excel.XlBordersIndex.xlInsideVertical)
          .LineStyle = Excel.XlLineStyle.xlContinuous
          .Weight = Excel.XlBorderWeight.xlThin
          .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
        End With
      End If
    End With
    msg = "       formated Column headings for " & rngRowHead.Address(ReferenceStyle:=Excel.XlReferenceStyle.xlA1).ToString & " " & Now.ToString("H:mm:ss:ffff")
    Trace.WriteLine(msg)
    Trace.Flush()

    msg = "       adding Column headings text " & Now.ToString("H:mm:ss:ffff")
    Trace.WriteLine(msg)
    Trace.Flush()

    Dim rngHeader As Object
    ' Each header cell gets a formula, "=" followed by the entry. Excel recalculates it, so the
    ' header follows whatever that formula refers to instead of holding fixed text.
    For i As Integer = 0 To _sRowHeaderAddress.GetUpperBound(0)
      _wksCLVTmpl.Columns((_rngTmpl.Offset(_iRow, _iCol + (i + 1))).Column).ColumnWidth = 10
      rngHeader = _rngTmpl.Offset(_iRow, _iCol + (i + 1))

      rngHeader.Formula = "=" & _sRowHeaderAddress.GetValue(i)
      rngHeader.Font.Size = 10
      rngHeader.Font.Bold = True
      rngHeader.Font.Italic = False
      rngHeader.Font.ColorIndex = 0
      rngHeader.Locked = True
      rngHeader.WrapText = True
      rngHeader.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
      rngHeader.VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
    Next i

    msg = "       added Column headings text " & Now.ToString("H:mm:ss:ffff")
    Trace.WriteLine(msg)
    Trace.Flush()

    'format the entire data as a GOOD CELL
    FormatDataArea( _
              _wksCLVTmpl.Range( _
              _rngTmpl.Offset(_iRow + 1, _iCol + 1), _
              _rngTmpl.Offset(_iRow + (_iSegments + 1), _iCol + _sRowHeaderAddress.GetLength(0))))

    ' The last column holds the CheckSum and is calculated by formula. See below.   
    SetCell(_wksCLVTmpl.Range( _
              _rngTmpl.Offset(_iRow + 1, _iCol + 1), _
              _rngTmpl.Offset(_iRow + (_iSegments + 1), _iCol + _iSegments + 1)), "", _
          10, False, False, 0, , True, Excel.XlHAlign.xlHAlignCenter, , "0%")

    ' The last data row is the lost segment. Its segment columns are set to 0, so its computed
    ' last column below evaluates to 1 - 0 = 100%.
    SetCell(_wksCLVTmpl.Range( _
              _rngTmpl.Offset(_iRow + (_iSegments + 1), _iCol + 1), _
              _rngTmpl.Offset(_iRow + (_iSegments + 1), _iCol + _iSegments)), 0, _
                      10, False, False, 0, , True, Excel.XlHAlign.xlHAlignCenter, , "0%")

    ' One pass per data row, the lost-segment row included. Each pass writes the computed column
    ' _iSegments + 1 and the message column _iSegments + 2.
    For i As Integer = 1 To _iSegments + 1
      ' The $ signs are stripped, so the SUM references are relative addresses such as C14 rather
      ' than $C$14.
      Dim col1 As String = _rngTmpl.Offset(_iRow + i, _iCol + 1).AddressLocal(,, Excel.XlReferenceStyle.xlA1).Replace("$", "")
      Dim col2 As String = _rngTmpl.Offset(_iRow + i, _iCol + _iSegments).AddressLocal(,, Excel.XlReferenceStyle.xlA1).Replace("$", "")
      With _rngTmpl.Offset(_iRow + i, _iCol + _iSegments + 1)
        .Font.Size = 10
        .Font.Bold = False
        .Font.Italic = False
        .Font.ColorIndex = 0
        .Locked = True
        .WrapText = False
        .HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        .VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
        ' The last column holds whatever share the segment columns leave over. For example,
        ' entries of 50%, 20% and 10% give 1 - 0.8 = 20%.
        .Formula = "=1-SUM(" & col1 & ":" & col2 & ")"
        .NumberFormat = "0%"
      End With ' Missing segment
      With _rngTmpl.Offset(_iRow + i, _iCol + _iSegments + 1)
        ' col2 is moved to the computed cell, so the check formula sums from the first segment
        ' column through the computed column.
        col2 = .AddressLocal(,, Excel.XlReferenceStyle.xlA1).Replace("$", "")
      End With  ' lost addres
      ' TEST FOR SUM > 1 
      With _rngTmpl.Offset(_iRow + i, _iCol + _iSegments + 2)
        ' The check cell sits one column right of the computed column and uses red font.
        .Font.Size = 10
        .Font.Bold = False
        .Font.Italic = False
        .Font.ColorIndex = 3 ' red
        .Locked = True
        .WrapText = False
        .HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        .VerticalAlignment = Excel.XlHAlign.xlHAlignCenter
        ' If the sum is below 1, the cell shows 100 × the shortfall followed by " percents left".
        ' If it is above 1, it shows "Remove ", then 100 × the excess, then " percents". For
        ' example, a sum of 1.25 gives "Remove 25 percents". A sum of exactly 1 leaves the cell
        ' empty.
        .Formula = "=IF(SUM(" & col1 & ":" & col2 & ")<1,CONCATENATE(100*(1-SUM(" & col1 & ":" & col2 & ")),"" percents left""),IF(SUM(" & col1 & ":" & col2 & ")>1,CONCATENATE(""Remove "",100*(SUM(" & col1 & ":" & col2 & ")-1),"" percents""),""""))"
      End With  ' test for sum > 1
    Next i

    ' This dashed border covers only the probability cells plus the computed column. It leaves out
    ' both the row-label column and the check column.
    _wksCLVTmpl.Range( _
          _rngTmpl.Offset(_iRow + 1, _iCol + 1), _
          _rngTmpl.Offset(_iRow + (_iSegments + 1), _iCol + (_iSegments + 1))). _
          BorderAround(Excel.XlLineStyle.xlDash, Excel.XlBorderWeight.xlMedium)

    ' transition matrix (Question 18)
    CLVPref.TransitionMatrixCellRange = _
    "''" & _wksCLVTmpl.Name & "'!" & _
    _wksCLVTmpl.Range(_rngTmpl.Offset(_iRow + 1, _iCol + 1), _
    _rngTmpl.Offset(_iRow + (_iSegments + 1), _iCol + (_iSegments + 1))).Address
  End Sub

#End Region

End Class
