' Draws thin continuous borders around an Excel range and along its inner cell edges, writing
' start and end timestamps to the trace output.
Imports System.Math
Imports System.Diagnostics
Imports Microsoft.Office.Interop.Excel


Partial Public Class BassAnalysis


    ''' <summary>
    ''' The parameter is typed Object, so its Address, BorderAround, Borders, Rows and Columns calls
    ''' are late-bound and resolved at run time.
    ''' </summary>
    Private Sub FormatDataArea(ByVal fillInRange As Object)
        Trace.WriteLine("       formatting data area for " & fillInRange.Address.ToString & " " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        fillInRange.BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlThin)
        ' A single-column range has no inner vertical edges, so this step runs only for wider
        ' ranges; a 5x1 range gets only horizontal lines.
        If (fillInRange.Columns.Count > 1) Then
            With fillInRange.Borders(XlBordersIndex.xlInsideVertical)
                .LineStyle = XlLineStyle.xlContinuous
                .Weight = XlBorderWeight.xlThin
                .ColorIndex = XlColorIndex.xlColorIndexAutomatic
            End With
        End If
        ' Likewise, inner horizontal lines are drawn only when the range spans more than one row.
        If (fillInRange.Rows.Count > 1) Then
            With fillInRange.Borders(XlBordersIndex.xlInsideHorizontal)
                .LineStyle = XlLineStyle.xlContinuous
                .Weight = XlBorderWeight.xlThin
                .ColorIndex = XlColorIndex.xlColorIndexAutomatic
            End With
        End If
        Trace.WriteLine("       formated data area for " & fillInRange.Address.ToString & " " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

    End Sub


End Class
