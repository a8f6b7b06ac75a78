' Writes worksheet content for the CLV workbook: a column of segment row labels ending in a
' lost-customers row, bordered data grids, and a settings table built from a CLVPreferences object
' starting at B2. SetCell is the shared step that writes a value and resets its formatting, and
' both the label and settings writers use it. AddSegmentsText must first run with Formula False so
' that _sRowHeaderAddress holds the label cell addresses. A later call with Formula True reads
' those addresses to place formulas that mirror the labels. The current job kind (_CurrentJob)
' decides whether labels are placeholders or list entries, and whether the analysis-only settings
' rows are written.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports MEXLgui
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing
Imports System.Threading.Thread 
Imports System.Diagnostics.Process

Partial Public Class CLVAnalysis
    ''' <summary>
    ''' Plain holder of settings that WriteCellRanges writes out as label/value pairs. All fields
    ''' start at zero, empty or Transactional until the caller sets them.
    ''' </summary>
    Class CLVPreferences
        ''' <summary>
        ''' WriteCellRanges writes these as the lowercase words "contractual" or "transactional",
        ''' not as their numbers.
        ''' </summary>
        Enum customerMode
            Transactional = 0
            Contractual = 1
        End Enum
        Public NoOfSegments As Integer = 0
        Public SegmentDescriptionCellRange As String = String.Empty
        Public TransitionMatrixCellRange As String = String.Empty
        Public NoOfPeriods As Integer = 0
        Public DiscountFactor As Integer = 0
        Public NotApplyPeriod1Discount As Boolean = False
        Public ModelMode As CLVPreferences.customerMode = CLVPreferences.customerMode.Transactional
    End Class

    ''' <summary>
    ''' Kinds of job compared against _CurrentJob. SimpleTemplate gives placeholder segment labels.
    ''' InteractiveTemplate and Analysis take labels from _sSegmentList, and only Analysis adds the
    ''' extra settings rows.
    ''' </summary>
    Private Enum enCLV
        None = 0
        SimpleTemplate = 1
        InteractiveTemplate = 2
        Analysis = 3
    End Enum

    ''' <summary>
    ''' Relative addresses (no "$") of the label cells written by AddSegmentsText, one per segment
    ''' plus the lost-customers row. The formula pass replays them.
    ''' </summary>
    Private _sRowHeaderAddress() As String

    Private Sub AddSegmentsText(ByVal wks As Worksheet, ByVal fillInRange As Range, Optional ByVal Formula As Boolean = False)

        Dim iRowOffset As Integer

        If Formula = False Then
            ' ReDim sets the upper bound, so there are _iSegments + 1 slots: one per segment and
            ' one for "Lost customers". With 0 segments there is a single slot, which the
            ' lost-customers row uses at offset 0.
            ReDim _sRowHeaderAddress(_iSegments)

            ' With 3 segments, labels go to rows _iRow+1.._iRow+3 at indices 0..2. The loop
            ' counter then ends at 3, so "Lost customers" lands on row _iRow+4 at index 3.
            If _iSegments > 1 Then
                For iRowOffset = 0 To _iSegments - 1
                    SetCell(fillInRange.Offset(_iRow + iRowOffset + 1, _iCol), GetSegments(iRowOffset), wrapText:=True)
                    _sRowHeaderAddress(iRowOffset) = fillInRange.Offset(_iRow + iRowOffset + 1, _iCol).AddressLocal.Replace("$", "")
                Next
            ElseIf _iSegments = 1 Then
                ' A single segment is labelled "Active customers" at index 0, and the counter is
                ' set to 1 so that "Lost customers" follows on the next row at index 1.
                iRowOffset = 1
                SetCell(fillInRange.Offset(_iRow + iRowOffset, _iCol), "Active customers", wrapText:=True)
                _sRowHeaderAddress(iRowOffset - 1) = fillInRange.Offset(_iRow + iRowOffset, _iCol).AddressLocal.Replace("$", "")
            End If
            ' Relies on iRowOffset holding one past the last label (the For loop's exit value, or
            ' 1 in the single-segment case), which keeps this row directly below the labels.
            SetCell(fillInRange.Offset(_iRow + iRowOffset + 1, _iCol), "Lost customers", wrapText:=True)
            _sRowHeaderAddress(iRowOffset) = fillInRange.Offset(_iRow + iRowOffset + 1, _iCol).AddressLocal.Replace("$", "")
        Else
            ' Needs a prior non-formula call, since the array is only filled there. The bound
            ' includes the lost-customers slot, so every recorded label gets a formula.
            For iRowOffset = 0 To _sRowHeaderAddress.GetUpperBound(0)
                With fillInRange.Offset(_iRow + iRowOffset + 1, _iCol)
                    ' The address carries no sheet name, so the formula resolves on the worksheet
                    ' that holds the target cell.
                    .Formula = "=" & _sRowHeaderAddress.GetValue(iRowOffset)
                    .Font.Size = 10
                    .Font.Bold = True
                    .Font.Italic = False
                    .Font.ColorIndex = 0
                    .Locked = True
                    .WrapText = True
                    .HorizontalAlignment = XlHAlign.xlHAlignLeft
                    .VerticalAlignment = XlHAlign.xlHAlignCenter
                End With
            Next
        End If

    End Sub
    ''' <summary>
    ''' Index is zero-based, so index 0 gives "Enter segment label 1 here". For the two list-backed
    ''' job kinds, index must be within _sSegmentList. Any other job kind gives an empty string.
    ''' </summary>
    Private Function GetSegments(ByVal index As Integer) As String
        If _CurrentJob = enCLV.SimpleTemplate Then
            Return "Enter segment label " & CStr(index + 1) & " here"
        ElseIf (_CurrentJob = enCLV.InteractiveTemplate Or _CurrentJob = enCLV.Analysis) Then
            Return _sSegmentList(index).ToString
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Draws an outer border, then thin automatic-colour inner lines. Used for the grids that sit
    ''' beside the segment labels.
    ''' </summary>
    Private Sub FormatDataArea(ByVal fillInRange As Range)

        Diagnostics.Trace.WriteLine("       formatting data area for " & fillInRange.Address.ToString & " " & Now.ToString("H:mm:ss:ffff"))
        Diagnostics.Trace.Flush()

        'format data area
        fillInRange.BorderAround(XlLineStyle.xlContinuous)
        ' Inner vertical lines are only drawn when the range has more than one column. Inner
        ' horizontal lines likewise need more than one row.
        If fillInRange.Columns.Count > 1 Then
            With fillInRange.Borders(XlBordersIndex.xlInsideVertical)
                .LineStyle = XlLineStyle.xlContinuous
                .Weight = XlBorderWeight.xlThin
                .ColorIndex = XlColorIndex.xlColorIndexAutomatic
            End With
        End If
        If fillInRange.Rows.Count > 1 Then
            With fillInRange.Borders(XlBordersIndex.xlInsideHorizontal)
                .LineStyle = XlLineStyle.xlContinuous
                .Weight = XlBorderWeight.xlThin
                .ColorIndex = XlColorIndex.xlColorIndexAutomatic
            End With
        End If

        Diagnostics.Trace.WriteLine("       formated data area for " & fillInRange.Address.ToString & " " & Now.ToString("H:mm:ss:ffff"))
        Diagnostics.Trace.Flush()
    End Sub
    ''' <summary>
    ''' Every call overwrites font, lock, wrap, alignment and number format with the given or
    ''' default values. Cells therefore end up unlocked and in "General" format unless told
    ''' otherwise. Interior fill and borders are left alone, which is why callers can set them
    ''' before or after.
    ''' </summary>
    Private Sub SetCell(ByVal rng As Range, ByVal value As Object, Optional ByVal size As Integer = 10, Optional ByVal bold As Boolean = False, Optional ByVal italic As Boolean = False, Optional ByVal colorIndex As Integer = 0, Optional ByVal locked As Boolean = False, Optional ByVal wrapText As Boolean = False, Optional ByVal HorAlign As XlHAlign = XlHAlign.xlHAlignGeneral, Optional ByVal VerAlign As XlVAlign = XlVAlign.xlVAlignCenter, Optional ByVal NumFormat As String = "General")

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
            .NumberFormat = NumFormat
        End With
    End Sub
    ''' <summary>
    ''' Lays out a fixed two-column table: labels in column B with grey fill, values in column C.
    ''' The rows are B3 segments, B4 segment description range and B5 transition matrix range.
    ''' Analysis jobs add B6 periods, B7 discount factor, B8 no-period-one flag and B9 customer
    ''' mode.
    ''' </summary>
    Private Sub WriteCellRanges(ByVal CurrWorksheet As Worksheet, ByVal CurrCellRange As CLVPreferences)

        Diagnostics.Trace.WriteLine("    Writing cell ranges in the hidden worksheet " & Now.ToString("H:mm:ss:ffff"))
        Diagnostics.Trace.Flush()

        Dim lRowOffset As Integer = 0
        Dim lColOffset As Integer = 0

        ' Title cell at size 14, bold and italic, with font colour index 41. Each setting then
        ' sits one row further down.
        Dim rngCLVPreferences As Range = CurrWorksheet.Range("B2")
        SetCell(rngCLVPreferences, "CLV preferences", 14, True, True, 41)
        ' Widens column B for the labels and column C for the values.
        CurrWorksheet.Columns(rngCLVPreferences.Column).ColumnWidth = 21
        CurrWorksheet.Columns(rngCLVPreferences.Column + 1).ColumnWidth = 14

        lRowOffset += 1

        'number of segments
        Dim rngNoOfSegments As Range = rngCLVPreferences.Offset(lRowOffset, lColOffset)
        With rngNoOfSegments
            ' Colour index 15 fills the label cell. The value cell beside it only gets a solid
            ' pattern with no colour set.
            .Interior.ColorIndex = 15
            .Interior.Pattern = XlPattern.xlPatternSolid
            .BorderAround(XlLineStyle.xlContinuous)
        End With
        ' Writing the label after the fill is safe because SetCell does not touch the interior or
        ' borders.
        SetCell(rngCLVPreferences.Offset(lRowOffset, lColOffset), "Number of Segments")
        With rngCLVPreferences.Offset(lRowOffset, lColOffset + 1)
            .Interior.Pattern = XlPattern.xlPatternSolid
            .BorderAround(XlLineStyle.xlContinuous)
        End With
        ' The segment count is written as text, while periods and discount factor further down are
        ' written as integers.
        SetCell(rngCLVPreferences.Offset(lRowOffset, lColOffset + 1), CurrCellRange.NoOfSegments.ToString)

        lRowOffset += 1

        'segment description cell range
        Dim rngSegmentDescriptionCellRange As Range = rngCLVPreferences.Offset(lRowOffset, lColOffset)
        With rngSegmentDescriptionCellRange
            .Interior.ColorIndex = 15
            .Interior.Pattern = XlPattern.xlPatternSolid
            .BorderAround(XlLineStyle.xlContinuous)
        End With
        SetCell(rngCLVPreferences.Offset(lRowOffset, lColOffset), "Segment Description Cell Range")
        With rngCLVPreferences.Offset(lRowOffset, lColOffset + 1)
            .Interior.Pattern = XlPattern.xlPatternSolid
            .BorderAround(XlLineStyle.xlContinuous)
        End With
        SetCell(rngCLVPreferences.Offset(lRowOffset, lColOffset + 1), CurrCellRange.SegmentDescriptionCellRange)

        lRowOffset += 1

        'transition matrix cell range
        Dim rngTransitionMatrixCellRange As Range = rngCLVPreferences.Offset(lRowOffset, lColOffset)
        With rngTransitionMatrixCellRange
            .Interior.ColorIndex = 15
            .Interior.Pattern = XlPattern.xlPatternSolid
            .BorderAround(XlLineStyle.xlContinuous)
        End With
        SetCell(rngCLVPreferences.Offset(lRowOffset, lColOffset), "Transition Matrix Cell Range")
        With rngCLVPreferences.Offset(lRowOffset, lColOffset + 1)
            .Interior.Pattern = XlPattern.xlPatternSolid
            .BorderAround(XlLineStyle.xlContinuous)
        End With
        SetCell(rngCLVPreferences.Offset(lRowOffset, lColOffset + 1), CurrCellRange.TransitionMatrixCellRange)

        ' The analysis-only settings are skipped for template jobs, so their table ends at row 5.
        If _CurrentJob = enCLV.Analysis Then

            lRowOffset += 1

            'number of periods
            Dim rngNoOfPeriods As Range = rngCLVPreferences.Offset(lRowOffset, lColOffset)
            With rngNoOfPeriods
                .Interior.ColorIndex = 15
                .Interior.Pattern = XlPattern.xlPatternSolid
                .BorderAround(XlLineStyle.xlContinuous)
            End With
            SetCell(rngCLVPreferences.Offset(lRowOffset, lColOffset), "Number of Periods")
            With rngCLVPreferences.Offset(lRowOffset, lColOffset + 1)
                .Interior.Pattern = XlPattern.xlPatternSolid
                .BorderAround(XlLineStyle.xlContinuous)
            End With
            SetCell(rngCLVPreferences.Offset(lRowOffset, lColOffset + 1), CurrCellRange.NoOfPeriods)

            lRowOffset += 1

            'DiscountFactor
            Dim rngDiscountFactor As Range = rngCLVPreferences.Offset(lRowOffset, lColOffset)
            With rngDiscountFactor
                .Interior.ColorIndex = 15
                .Interior.Pattern = XlPattern.xlPatternSolid
                .BorderAround(XlLineStyle.xlContinuous)
            End With
            SetCell(rngCLVPreferences.Offset(lRowOffset, lColOffset), "Discount Factor")
            With rngCLVPreferences.Offset(lRowOffset, lColOffset + 1)
                .Interior.Pattern = XlPattern.xlPatternSolid
                .BorderAround(XlLineStyle.xlContinuous)
            End With
            SetCell(rngCLVPreferences.Offset(lRowOffset, lColOffset + 1), CurrCellRange.DiscountFactor)

            lRowOffset += 1

            'NotApplyPeriod1Discount
            Dim rngNotApplyPeriod1Discount As Range = rngCLVPreferences.Offset(lRowOffset, lColOffset)
            With rngNotApplyPeriod1Discount
                .Interior.ColorIndex = 15
                .Interior.Pattern = XlPattern.xlPatternSolid
                .BorderAround(XlLineStyle.xlContinuous)
            End With
            SetCell(rngCLVPreferences.Offset(lRowOffset, lColOffset), "No Period One Discount Factor")
            With rngCLVPreferences.Offset(lRowOffset, lColOffset + 1)
                .Interior.Pattern = XlPattern.xlPatternSolid
                .BorderAround(XlLineStyle.xlContinuous)
            End With
            ' A Boolean's ToString writes "True" or "False" into the cell.
            SetCell(rngCLVPreferences.Offset(lRowOffset, lColOffset + 1), CurrCellRange.NotApplyPeriod1Discount.ToString)

            lRowOffset += 1

            'Customer Mode
            Dim rngModelMode As Range = rngCLVPreferences.Offset(lRowOffset, lColOffset)
            With rngModelMode
                .Interior.ColorIndex = 15
                .Interior.Pattern = XlPattern.xlPatternSolid
                .BorderAround(XlLineStyle.xlContinuous)
            End With
            SetCell(rngCLVPreferences.Offset(lRowOffset, lColOffset), "Customer Mode")
            With rngCLVPreferences.Offset(lRowOffset, lColOffset + 1)
                .Interior.Pattern = XlPattern.xlPatternSolid
                .BorderAround(XlLineStyle.xlContinuous)
            End With
            ' Only Contractual writes "contractual", and any other mode value falls through to
            ' "transactional".
            If CurrCellRange.ModelMode = CLVPreferences.customerMode.Contractual Then
                SetCell(rngCLVPreferences.Offset(lRowOffset, lColOffset + 1), "contractual")
            Else
                SetCell(rngCLVPreferences.Offset(lRowOffset, lColOffset + 1), "transactional")
            End If
        End If
        Diagnostics.Trace.WriteLine("    Written cell ranges in the hidden worksheet " & Now.ToString("H:mm:ss:ffff"))
        Diagnostics.Trace.Flush()
    End Sub
End Class
