' Writes segment labels and draws grid borders on Excel ranges for the resource allocation sheet.
' AddSegmentsText works in two modes: it writes one text label per segment, taken from
' GetSegments, or it writes CONCATENATE formulas that join row-header cells with recorded
' column-header cells. Only the label pass, run for the base scenario, fills
' _sColumnHeaderAddress, and the formula pass reads from it. FormatDataArea outlines a range and
' adds inner lines where it has more than one column or row.
Imports Microsoft.Office.Interop


Imports MarketSimManaged
Imports ConjointLib
Imports OGC = Microsoft.Office.Core
Imports XL = Microsoft.Office.Interop.Excel
Imports System.Diagnostics
Imports VBA = Microsoft.Vbe.Interop
Partial Public Class ResourceAllocation
#Region "Declarations"

#End Region

    Private Sub FormatDataArea(ByVal fillInRange As Object)
        Trace.WriteLine("       formatting data area for " & fillInRange.Address.ToString & " " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        fillInRange.BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin)
        With fillInRange
            ' Inner lines are set only when the range has interior boundaries in that direction,
            ' so a single cell gets just the outline.
            If .Columns.Count > 1 Then
                With .Borders(Excel.XlBordersIndex.xlInsideVertical)
                    .LineStyle = Excel.XlLineStyle.xlContinuous
                    .Weight = Excel.XlBorderWeight.xlThin
                    .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
                End With
            End If
            If .Rows.Count > 1 Then
                With .Borders(Excel.XlBordersIndex.xlInsideHorizontal)
                    .LineStyle = Excel.XlLineStyle.xlContinuous
                    .Weight = Excel.XlBorderWeight.xlThin
                    .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
                End With
            End If
        End With
        Trace.WriteLine("       formated data area for " & fillInRange.Address.ToString & " " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

    End Sub
    Private Sub AddSegmentsText(ByVal wks As Object, ByVal fillInRange As Object, ByVal sec As enSection, Optional ByVal Formula As Boolean = False)
        Dim iSeg As Integer
        Dim iCol As Integer

        If Not Formula Then
            ' With one segment or none, no labels are written. Otherwise segment iSeg goes to
            ' column offset _iCol + iSeg + 1, so with _iCol = 0 and three segments the labels land
            ' at offsets 1, 2 and 3.
            If _iSegments > 1 Then
                For iSeg = 0 To _iSegments - 1
                    Me.SetCell(fillInRange.Offset(_iRow, _iCol + iSeg + 1), Me.GetSegments(iSeg), 10, False, False, 0, False, True, Excel.XlHAlign.xlHAlignCenter, Excel.XlHAlign.xlHAlignCenter, "General")
                    If sec = enSection.BaseScenario Then
                        ' The address is built as the sheet name, "!", and the A1 address with
                        ' dollar signs removed, so the formula pass can paste it straight into
                        ' CONCATENATE.
                        _sColumnHeaderAddress(iSeg) = fillInRange.Worksheet.Name & "!" & fillInRange.Offset(_iRow, _iCol + iSeg + 1).AddressLocal(, , Excel.XlReferenceStyle.xlA1).Replace("$", "")
                    End If
                Next
            End If
        Else
            iCol = _iCol
            ' Runs over indices 0 through GetUpperBound(0) - 1. Each segment takes two adjacent
            ' columns, so with _iCol = 0, segment 0 fills offsets 1 and 2 and segment 1 fills
            ' offsets 3 and 4.
            For iSeg = 0 To _sColumnHeaderAddress.GetUpperBound(0) - 1
                With fillInRange.Offset(_iRow, iCol + 1)
                    ' This gives a header that reads as the first row header, then " for ", then
                    ' the segment's column header.
                    .Formula = "=CONCATENATE(" & _sRowHeaderAddress(0) & ","" for ""," & _sColumnHeaderAddress(iSeg) & ")"
                    With .Font
                        .Size = 10
                        .Bold = True
                        .Italic = False
                        .ColorIndex = 0
                    End With
                    .Locked = True
                    .WrapText = True
                    .HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    .VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                End With
                With fillInRange.Offset(_iRow, iCol + 2)
                    .Formula = "=CONCATENATE(" & _sRowHeaderAddress(1) & ","" for ""," & _sColumnHeaderAddress(iSeg) & ")"
                    With .Font
                        .Size = 10
                        .Bold = True
                        .Italic = False
                        .ColorIndex = 0
                    End With
                    .Locked = True
                    .WrapText = True
                    .HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    .VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                End With
                iCol += 2
            Next
        End If
    End Sub
    ''' <summary>
    ''' For SimpleTemplate this returns a 1-based placeholder, so index 0 gives "Enter segment label
    ''' 1 here". Interactive and analysis jobs read _sSegmentList, and any other job gets an empty
    ''' string.
    ''' </summary>
    Private Function GetSegments(ByVal index As Integer) As String
        If Me._CurrentJob = enReAllocation.SimpleTemplate Then
            GetSegments = "Enter segment label " & CStr(index + 1) & " here"
        ElseIf Me._CurrentJob = enReAllocation.InteractiveTemplate Or Me._CurrentJob = enReAllocation.Analysis Then
            GetSegments = Me._sSegmentList(index).ToString
        Else
            GetSegments = ""
        End If
    End Function

End Class
