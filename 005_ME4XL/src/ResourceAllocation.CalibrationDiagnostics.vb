' Builds, for one customer segment, a block on the Diagnostics worksheet and a chart sheet that
' compare calibration data with the fitted response curve, then lists the fitted parameters for
' the current response model. The ByRef iRow is the shared cursor: each call writes below the
' previous segment's block and leaves iRow past its own table. Chart sheets are chained, so each
' new one follows the last chart in the workbook.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core

Imports MEXLException
Imports PerceptualMapBase
Imports ConjointPart
Imports MEXLama
Imports LINMAP
Imports LOOKSLibrary

Imports UpdateNamespace

Partial Public Class ResourceAllocation


#Region "   MEXLSPMeth"

#Region "       Generate Spreadsheet"

#Region "           AddCalibrationDiagnostics"
   ''' <summary>
   ''' The values rows run from 1 to the upper bound of dimension 0. Column 1 of values holds the
   ''' effort (x) and column 0 holds the observed revenue. params holds the fitted coefficients.
   ''' </summary>
   Private Sub AddCalibrationDiagnostics(ByRef wb As Object, ByVal iSegment As Integer, ByRef values(,) As Double, ByRef params() As Double, ByRef iRow As Integer, ByVal segmentName As String, ByVal effortFix As Boolean)
        Trace.WriteLine("        Adding Calibration Diagnostics")
        Trace.Flush()

        Dim i As Integer
        Dim ws, ch As Object
        ws = wb.Worksheets("Diagnostics")
        Trace.WriteLine("            Got worksheet")
        Trace.Flush()
        ' iRow = 0 marks the first segment, so only that call sets the starting row and the column
        ' widths.
        If iRow = 0 Then
            iRow = 2
            ws.Columns("A:A").ColumnWidth = 1
            ws.Columns("B:D").ColumnWidth = 13.57
        End If
        Dim anRows As Integer = values.GetUpperBound(0)
        ' This gives the depth of the formatted block; with a values upper bound of 5, anRows = 5
        ' and anStopRow = 8.
        Dim anStopRow As Integer = (anRows - 1) * 2
        ' The first chart is placed relative to the worksheet; later charts go after the most
        ' recent chart so that segment order is kept.
        If wb.Charts.Count = 0 Then
            Trace.WriteLine("            Adding first chart")
            Trace.Flush()
            ch = wb.Charts.Add(, ws)
        Else
            Trace.WriteLine("            Adding subsequent chart")
            Trace.Flush()
            ch = wb.Charts.Add(, wb.Charts(wb.Charts.Count))
        End If
        ' Prefixing the segment index keeps chart sheet names apart when two segments share a
        ' name.
        ch.Name = iSegment & "-" & InstallInfo.SafeName(segmentName)
        Call Utils.FormatGrid(ws, iRow, 2, anStopRow, 2, "Response Curve Estimation for " & segmentName, "Calibration data and estimated response curve for " & segmentName, 0, "Sales reps.", "Revenues for " & segmentName)
        Trace.WriteLine("                Formatted grid")
        Trace.Flush()
        iRow += 2
        ws.Cells(iRow, 3).Value = "Calibration Data"
        ws.Cells(iRow, 4).Value = "Response Curve"

        With ws.Range(ws.Cells(iRow, 2), ws.Cells(iRow, 4))
            .HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            .VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            .Font.Bold = True
            .WrapText = True
        End With

        iRow += 1
        ' These are the data rows under the header row, formatted from iRow to iRow + anStopRow.
        With ws.Range(ws.Cells(iRow, 2), ws.Cells(iRow + anStopRow, 4))
            .Interior.Pattern = Excel.XlPattern.xlPatternNone
            .HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            .VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
        End With

        ' Rows alternate: even offsets hold a calibration point (effort, observed value, curve
        ' value), and odd offsets hold the effort midway to the next point with only a curve
        ' value. This gives the smoothed curve extra points. With anRows = 5, the loop fills
        ' offsets 0 to 5.
        For i = 1 To anRows - 2
            'Write Data for Chart
            ws.Cells(iRow + i * 2 - 2, 2).Value = values(i, 1)
            ws.Cells(iRow + i * 2 - 2, 3).Value = values(i, 0)
            ws.Cells(iRow + i * 2 - 1, 2).Value = (values(i, 1) + values(i + 1, 1)) / 2
            ' With effortFix set, efforts are divided by the effort in values row 3 before being
            ' passed to GenericFunc, and the last argument is False. Otherwise raw efforts are
            ' passed with True.
            If effortFix Then
                ws.Cells(iRow + i * 2 - 2, 4).Value = GenericFunc(values(i, 1) / values(3, 1), params, values, False)
                ws.Cells(iRow + i * 2 - 1, 4).Value = GenericFunc((values(i, 1) + values(i + 1, 1)) / (2 * values(3, 1)), params, values, False)
            Else
                ws.Cells(iRow + i * 2 - 2, 4).Value = GenericFunc(values(i, 1), params, values, True)
                ws.Cells(iRow + i * 2 - 1, 4).Value = GenericFunc((values(i, 1) + values(i + 1, 1)) / 2, params, values, True)
            End If
        Next i
        ' The second-to-last point is written after the loop because it has no midpoint row after
        ' it. With anRows = 5, it lands at offset 6.
        ws.Cells(iRow + 2 * (anRows - 2), 2).Value = values(anRows - 1, 1)
        ws.Cells(iRow + 2 * (anRows - 2), 3).Value = values(anRows - 1, 0)
        If effortFix Then
            ws.Cells(iRow + 2 * (anRows - 2), 4).Value = GenericFunc(values(anRows - 1, 1) / values(3, 1), params, values, Not effortFix)
        Else
            ws.Cells(iRow + 2 * (anRows - 2), 4).Value = GenericFunc(values(anRows - 1, 1), params, values, Not effortFix)
        End If
        ' The final values row goes on the next row, with the observed and curve values in columns
        ' 3 and 4 only.
        ws.Cells(iRow + 2 * (anRows - 2) + 1, 3).Value = values(anRows, 0)
        If effortFix Then
            ws.Cells(iRow + 2 * (anRows - 2) + 1, 4).Value = GenericFunc(values(anRows, 1) / values(3, 1), params, values, Not effortFix)
        Else
            ws.Cells(iRow + 2 * (anRows - 2) + 1, 4).Value = GenericFunc(values(anRows, 1), params, values, Not effortFix)
        End If

        'Generate Charts
        ch.ChartType = Excel.XlChartType.xlXYScatterSmooth

        ' The chart range starts at the header row, so the series take their names from it. Column
        ' B is x, "Calibration Data" is series 1 and "Response Curve" is series 2. With anRows =
        ' 5, it ends at offset 7.
        ch.SetSourceData(ws.Range(ws.Cells(iRow - 1, 2), ws.Cells(iRow + 1 + 2 * (anRows - 2), 4)), Excel.XlRowCol.xlColumns)
        With ch
            .PlotArea.Fill.TwoColorGradient(MsoGradientStyle.msoGradientHorizontal, 1)
            .PlotArea.Fill.Visible = MsoTriState.msoTrue
            .PlotArea.Fill.ForeColor.SchemeColor = 2
            .PlotArea.Fill.BackColor.SchemeColor = 48
            .HasTitle = True
            .ChartTitle.Characters.Text = segmentName
            .Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).HasTitle = True
            .Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).AxisTitle.Characters.Text = "Effort for " & segmentName
        End With

        Trace.WriteLine("            Formatting series")
        Trace.Flush()
        ' The calibration series shows markers only, so the blank midpoint cells do not draw
        ' lines.
        With ch.SeriesCollection(1)
            Trace.WriteLine("                got series 1")
            Trace.Flush()
            .MarkerStyle = Excel.XlMarkerStyle.xlMarkerStyleCircle
            .Border.LineStyle = Excel.XlLineStyle.xlLineStyleNone
            Trace.WriteLine("                formatted series 1")
            Trace.Flush()
        End With
        ' The curve series is drawn as a medium line without markers.
        With ch.SeriesCollection(2)
            Trace.WriteLine("                got series 2")
            Trace.Flush()
            .MarkerStyle = Excel.XlMarkerStyle.xlMarkerStyleNone
            .Border.Weight = Excel.XlBorderWeight.xlMedium
            Trace.WriteLine("                formatted series 2")
            Trace.Flush()
        End With

        'diagnose response model
        iRow += anStopRow + 2
        ' The table starts two rows below the formatted data block.
        Dim names() As String = {"Min", "Max", "Shape", "Shift"}
        ' c picks a middle calibration row. With an upper bound of 5, c = (1 + 5) / 2 = 3.
        Dim c As Integer = CInt((1 + values.GetUpperBound(0)) / 2)
        Select Case _model
            Case ResponseModel.AdBudg
                Call Utils.FormatGrid(ws, iRow, 2, 3, 1, "Parameter Estimates for " & segmentName, "Parameter estimates (adbudg function) for " & segmentName & ".", 0, "", "")
                iRow += 2
                For i = 0 To 3
                    ws.Cells(iRow + i, 2).Value = names(i)
                Next i
                ' With effortFix set, Min is simply the observed value of row 1. Otherwise it is
                ' shifted by the gap between the observed value at row c and the model's
                ' prediction there.
                If effortFix Then
                    ws.Cells(iRow, 3).Value = values(1, 0)
                Else
                    ws.Cells(iRow, 3).Value = values(1, 0) + values(c, 0) - ModAdbudg(values(c, 1), params(0), values(1, 0), params(1), params(2))
                End If
                ' The model's params(0) is stored relative to the row 1 value, so Max adds that
                ' value back.
                ws.Cells(iRow + 1, 3).Value = params(0) + values(1, 0)
                ws.Cells(iRow + 2, 3).Value = params(1)
                ws.Cells(iRow + 3, 3).Value = params(2)
            ' The exponential model has one fewer coefficient, so only Min, Max and Shape are
            ' written.
            Case ResponseModel.Exp
                Call Utils.FormatGrid(ws, iRow, 2, 3, 1, "Paramater Estimates for " & segmentName, "Parameter estimates (exponential function) for " & segmentName & ".", 0, "", "")
                iRow += 2
                For i = 0 To 2
                    ws.Cells(iRow + i, 2).Value = names(i)
                Next i
                ws.Cells(iRow, 3).Value = values(1, 0) + values(c, 0) - ModExponent(values(c, 1), params(0), values(1, 0), params(1))
                ws.Cells(iRow + 1, 3).Value = params(0) + values(1, 0)
                ws.Cells(iRow + 2, 3).Value = params(1)
            Case ResponseModel.Logit
                Call Utils.FormatGrid(ws, iRow, 2, 3, 1, "Paramater Estimates for " & segmentName, "Parameter estimates (logit function) for " & segmentName & ".", 0, "", "")
                iRow += 2
                For i = 0 To 3
                    ws.Cells(iRow + i, 2).Value = names(i)
                Next i
                ws.Cells(iRow, 3).Value = values(1, 0) + values(c, 0) - ModLogit(values(c, 1), params(0), values(1, 0), params(1), params(2))
                ws.Cells(iRow + 1, 3).Value = params(0) + values(1, 0)
                ws.Cells(iRow + 2, 3).Value = params(1)
                ws.Cells(iRow + 3, 3).Value = params(2)
        End Select
        ' The label and value formatting covers five rows so that the longest table is included
        ' whatever the model.
        With ws.Range(ws.Cells(iRow, 2), ws.Cells(iRow + 4, 2))
            .Font.Bold = True
            .HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            .VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
        End With
        With ws.Range(ws.Cells(iRow, 3), ws.Cells(iRow + 4, 3))
            .Interior.Pattern = Excel.XlPattern.xlPatternNone
            .HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            .VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
        End With
        ' Each advance leaves two blank rows after the last parameter: 4 parameters plus 2 for
        ' AdBudg and Logit, 3 plus 2 for Exp. Any other model writes no table and does not advance
        ' iRow here.
        Select Case _model
            Case ResponseModel.AdBudg
                iRow += 6
            Case ResponseModel.Exp
                iRow += 5
            Case ResponseModel.Logit
                iRow += 6
        End Select
    End Sub

#End Region


#End Region


#End Region
End Class
