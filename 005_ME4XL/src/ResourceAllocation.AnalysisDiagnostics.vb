' Builds a "Diagnostics" worksheet and charts that explain a resource-allocation result by
' comparing base effort with recommended effort per segment. When the user asks for them, it also
' estimates opportunity costs by nudging binding constraints by one unit and re-running the
' optimizer, and it runs an effort sensitivity sweep on a separate optimizer. Every optimizer run
' overwrites the recommended-effort cells, so the method snapshots them first and writes them back
' after each phase. The variable row tracks the next free sheet row, and the chart source
' addresses later in the method depend on that arithmetic.
Option Strict Off
Option Explicit On

Imports System.Math

Imports Microsoft.Office.Interop.Excel

Imports MEXLGUI

Partial Public Class ResourceAllocation


#Region "Diagnostics"

    ''' <summary>
    ''' rngBase holds segment names in row 1 and base efforts in row 2, and rngRec holds recommended
    ''' efforts in row 2; those cells are the optimizer's input cells. rngTarget is the objective
    ''' cell and globalRng is the total-effort cell. The phases run in a fixed order: the base vs.
    ''' recommended table, then optional opportunity costs, then optional sensitivity, then the
    ''' optional scenario chart.
    ''' </summary>
    Private Sub AddAnalysisDiagnostics(ByRef applicationObject As Object, ByRef wb As Object, ByRef rngBase As Object, ByRef rngRec As Object, ByRef rngTarget As Object, ByRef frmSetup As frmRAAnalysis, ByRef frmCons As frmRAConstraints, ByRef globalRng As Object)
        Diagnostics.Trace.WriteLine("    Adding Resource Allocation analysis diagnostics")
        Diagnostics.Trace.Flush()

        Dim base As Double

        Dim wks As Object, cht As Object
        Dim row As Integer, i As Integer, tmp As Integer, con As Integer, tmpSegs() As Double
        Dim shadowPriceMiddle As Double, shadowPriceMin As Double, shadowPriceMax As Double
        Dim totRange As Object
        Dim tmpTot As Double
        Dim shadowRange As Object
        Dim tmpOpt As Optimizer
        Dim effortLevel As Double
        '************************************************
        'Add base vs. rec diagnostics
        wks = wb.Sheets(1)
        ' Sheet 1 is renamed so the chart source references below can address it as "Diagnostics".
        wks.Name = "Diagnostics"
        row = 2
        With wks
            .Columns("A:A").ColumnWidth = 1.71
            .Columns("B:B").ColumnWidth = 20
            .Columns("C:Z").ColumnWidth = 14

            ' The grid title occupies rows 2 and 3, so segment names go in row 4, base efforts in
            ' row 5 and recommended efforts in row 6.
            Utils.FormatGrid(wks, row, 2, 2, _iSegments + 1, "Base vs. Recommended Scenario", "Base vs. recommended effort, per segment and total.", 0, "Scenario", "Segments")

            .Cells(5, 2).Value = "Base scenario"
            .Cells(6, 2).Value = "Recommended scenario"

            ' Despite its name, shadowPriceMiddle accumulates the total recommended effort; it
            ' later scales the sensitivity levels and gates the zero-effort check.
            shadowPriceMiddle = 0
            base = 0
            ' tmpSegs is indexed 1 to _iSegments, with slot 0 unused, and keeps the recommended
            ' efforts as found so rngRec can be restored after optimizer runs change it.
            ReDim tmpSegs(_iSegments)
            For i = 1 To _iSegments
                .Cells(4, 2 + i).Value = rngBase.Cells(1, i).Value
                .Cells(5, 2 + i).Value = rngBase.Cells(2, i).Value
                base = base + rngBase.Cells(2, i).Value

                .Cells(6, 2 + i).Value = rngRec.Cells(2, i).Value
                tmpSegs(i) = rngRec.Cells(2, i).Value
                .Cells(6, 2 + i).NumberFormat = "#,##0.0"
                shadowPriceMiddle = shadowPriceMiddle + rngRec.Cells(2, i).Value
            Next

            .Cells(4, _iSegments + 3).Value = "Total"
            .Cells(5, _iSegments + 3).Value = base
            .Cells(6, _iSegments + 3).Value = shadowPriceMiddle
            ' The two totals in the column after the last segment (_iSegments + 3) are
            ' highlighted.
            totRange = .Range(.Cells(5, _iSegments + 3), .Cells(6, _iSegments + 3))

            totRange.Interior.ColorIndex = 36
            totRange.Interior.Pattern = XlPattern.xlPatternSolid
            totRange.Interior.PatternColorIndex = XlColorIndex.xlColorIndexAutomatic

            ' The table started at row 2, so the next section starts at row 9.
            row = row + 7
            Diagnostics.Trace.WriteLine("        Finished base vs. rec table")
            Diagnostics.Trace.Flush()
        End With

        '************************************************
        'Add shadow price diagnostics 
        If frmSetup.cbShadow.Checked And frmSetup.cbShadow.Enabled = True Then
            Diagnostics.Trace.WriteLine("        Starting shadow prices")
            Diagnostics.Trace.Flush()

            ' With row = 9, the title sits at rows 9 and 10, segment names at row 11, recommended
            ' effort at row 12 and opportunity costs at row 13 once row is advanced by 2.
            Utils.FormatGrid(wks, row, 2, 2, _iSegments + 1, "Opportunity Costs", "Opportunity costs represent the additional net margin you would achieve by relaxing effort constraint by 1 unit, per segment or in total.", 0, "Efforts and opportunity costs", "Segments")
            row = row + 2

            'actual efforts for rec when we do the "fast" sensitivity run
            wks.Cells(row + 1, 2).Value = "Recommended effort"

            'Now we add the one sens. test for each segment/cb
            wks.Cells(row + 2, 2).Value = "Opportunity costs"
            For i = 1 To _iSegments

                ' Both values are reset for each segment, so the max branch below always compares
                ' against a min value of 0.
                shadowPriceMin = 0
                shadowPriceMax = 0

                'Efforts and Shadow Prices
                wks.Cells(row, 2 + i).Value = rngBase.Cells(1, i).Value
                wks.Cells(row + 1, 2 + i).Value = tmpSegs(i)
                wks.Cells(row + 1, 2 + i).NumberFormat = "#,##0.0"

                'Debug
                Diagnostics.Trace.WriteLine("            Finding shadow prices...")
                Diagnostics.Trace.Flush()

                Diagnostics.Trace.WriteLine("            con(" & CStr(i) & ") is a minimum? ")
                Diagnostics.Trace.Flush()
                If IsNothing(frmCons) Then
                    Diagnostics.Trace.WriteLine("where'd our dialog box go?")
                    Diagnostics.Trace.Flush()
                End If
                Diagnostics.Trace.WriteLine("                " & CStr(frmCons(i)))
                Diagnostics.Trace.Flush()

                Diagnostics.Trace.WriteLine("               =" & CStr(frmCons.GetMin(i)))
                Diagnostics.Trace.Flush()

                Diagnostics.Trace.WriteLine("            RecRange(2," & CStr(i) & ") is ")
                Diagnostics.Trace.Flush()
                Diagnostics.Trace.WriteLine("                " & (rngRec.Cells(2, i).Value))
                Diagnostics.Trace.Flush()


                ' A lower bound counts as binding when the flag frmCons(i) is set, the effort is
                ' not essentially zero, and the effort sits within 0.01 of GetMin(i). For example,
                ' with a min of 50, an effort of 50.005 qualifies but 50.02 does not.
                If frmCons(i) And (Abs(tmpSegs(i)) > 0.001) And (tmpSegs(i) < (frmCons.GetMin(i) + 0.01)) Then
                    Diagnostics.Trace.WriteLine("                  MIN: Restore original recs")
                    Diagnostics.Trace.Flush()

                    ' Earlier segments' optimizer runs may have changed rngRec, so the snapshot is
                    ' written back before this perturbation.
                    For tmp = 1 To _iSegments
                        rngRec.Cells(2, tmp).Value = tmpSegs(tmp)
                    Next

                    Diagnostics.Trace.WriteLine("                  MIN: Fix constraints")
                    Diagnostics.Trace.Flush()

                    ' Every constraint from index 1 has its weight multiplied by 0.1 each time a
                    ' binding branch runs, so the scaling compounds across segments in the same
                    ' call.
                    For con = 1 To opt.Constraints.GetUpperBound(0)
                        opt.Constraints(con).Weight = opt.Constraints(con).Weight * 0.1
                    Next

                    Diagnostics.Trace.WriteLine("                  MIN: Find shadow price cost of min")
                    Diagnostics.Trace.Flush()

                    For con = 1 To opt.Constraints.GetUpperBound(0)
                        ' Not applies to the whole comparison, so this matches Greater or Equal
                        ' constraints on input cell i.
                        If (opt.Constraints(con).InputCell = i And Not opt.Constraints(con).Type = ConstraintType.Smaller) Then

                            ' The opportunity cost is a finite difference: the objective is
                            ' captured, the bound is loosened by one unit, and the objective is
                            ' re-read after the run. For example, a target that goes from 1000 to
                            ' 1012 gives 12.
                            shadowPriceMin = -rngTarget.Cells(1, 1).Value

                            opt.Constraints(con).BoundaryValue = opt.Constraints(con).BoundaryValue - 1
                            ' The run rewrites rngRec and changes rngTarget; the trace lines below
                            ' log the perturbed solution.
                            opt.RunOptimization(False)

                            Diagnostics.Trace.WriteLine("    Min Constraint for segment " & CStr(i))

                            For tmp = 1 To _iSegments
                                Diagnostics.Trace.WriteLine("   " & CStr(tmp) & "," & rngRec.Cells(2, tmp).Value)
                            Next

                            Diagnostics.Trace.WriteLine("    " & CStr(shadowPriceMin))

                            Diagnostics.Trace.WriteLine("  - " & rngTarget.Cells(1, 1).Value)
                            shadowPriceMin = shadowPriceMin + rngTarget.Cells(1, 1).Value
                            Diagnostics.Trace.WriteLine("  = " & CStr(shadowPriceMin))

                            ' The bound goes back to its original value so later segments and the
                            ' total row perturb the unmodified constraint.
                            opt.Constraints(con).BoundaryValue = opt.Constraints(con).BoundaryValue + 1

                            wks.Cells(row + 2, 2 + i).Value = shadowPriceMin
                            wks.Cells(row + 2, 2 + i).Style = "Currency"
                        End If
                    Next

                ElseIf frmCons.IsMax(i) And tmpSegs(i) > (frmCons.GetMax(i) - 0.01) Then
                    Diagnostics.Trace.WriteLine("                  MAX: Restore original recs")
                    Diagnostics.Trace.Flush()

                    For tmp = 1 To _iSegments
                        rngRec.Cells(2, tmp).Value = tmpSegs(tmp)
                    Next

                    Diagnostics.Trace.WriteLine("                  MAX: fix constraints")
                    Diagnostics.Trace.Flush()

                    For con = 1 To opt.Constraints.GetUpperBound(0)
                        opt.Constraints(con).Weight = opt.Constraints(con).Weight * 0.1
                    Next

                    Diagnostics.Trace.WriteLine("                  MAX: find shadow price of max")
                    Diagnostics.Trace.Flush()
                    For con = 1 To opt.Constraints.GetUpperBound(0)
                        If (opt.Constraints(con).InputCell = i And Not opt.Constraints(con).Type = ConstraintType.Greater) Then

                            shadowPriceMax = -rngTarget.Cells(1, 1).Value

                            opt.Constraints(con).BoundaryValue = opt.Constraints(con).BoundaryValue + 1
                            opt.RunOptimization(False)

                            ' The max case raises the bound by one unit and takes the gain in the
                            ' objective the same way as the min case.
                            shadowPriceMax = shadowPriceMax + rngTarget.Cells(1, 1).Value

                            opt.Constraints(con).BoundaryValue = opt.Constraints(con).BoundaryValue - 1

                            'Can't show a negative price like this. Always have min
                            If shadowPriceMax > shadowPriceMin Then
                                ' shadowPriceMin is 0 on this path, so only a positive gain is
                                ' written. For example, a target that falls from 1000 to 995 gives
                                ' -5, and the cell is left empty.
                                wks.Cells(row + 2, 2 + i).Value = shadowPriceMax
                                wks.Cells(row + 2, 2 + i).Style = "Currency"
                            End If
                        End If
                    Next
                Else
                    ' Segments with no binding bound, or a binding min at zero effort, show "n/a"
                    ' instead of a price.
                    wks.Cells(row + 2, 2 + i).Value = "n/a"
                    wks.Cells(row + 2, 2 + i).HorizontalAlignment = XlHAlign.xlHAlignCenter
                End If
            Next

            Diagnostics.Trace.WriteLine("                TOTAL constraint")
            Diagnostics.Trace.Flush()

            wks.Cells(row, _iSegments + 3).Value = "Total"

            ' The recommended total is shown again above the total opportunity cost.
            wks.Cells(row + 1, _iSegments + 3).Value = shadowPriceMiddle

            ' This recomputes the same sum already held in shadowPriceMiddle, from the snapshot.
            tmpTot = 0
            For i = 1 To _iSegments
                tmpTot = tmpTot + tmpSegs(i)
            Next

            shadowPriceMin = 0
            shadowPriceMax = 0

            ' Index 0 of the constraint dialog refers to the global total-effort constraint,
            ' tested with the same 0.001 and 0.01 tolerances as the segments.
            If frmCons(0) And (Abs(tmpTot) > 0.001) And (tmpTot < (frmCons.GetMin(0) + 0.01)) Then
                For tmp = 1 To _iSegments
                    rngRec.Cells(2, tmp).Value = tmpSegs(tmp)
                Next

                For con = 1 To opt.Constraints.GetUpperBound(0)
                    opt.Constraints(con).Weight = opt.Constraints(con).Weight * 0.1
                Next

                For con = 1 To opt.Constraints.GetUpperBound(0)
                    ' Constraints whose InputCell is 0 are the ones applied to total effort.
                    If (opt.Constraints(con).InputCell = 0 And Not (opt.Constraints(con).Type = ConstraintType.Smaller)) Then
                        shadowPriceMin = -rngTarget.Cells(1, 1).Value

                        opt.Constraints(con).BoundaryValue = opt.Constraints(con).BoundaryValue - 1
                        opt.RunOptimization(False)

                        shadowPriceMin = shadowPriceMin + rngTarget.Cells(1, 1).Value

                        opt.Constraints(con).BoundaryValue = opt.Constraints(con).BoundaryValue + 1

                        wks.Cells(row + 2, _iSegments + 3).Value = shadowPriceMin
                        wks.Cells(row + 2, _iSegments + 3).Style = "Currency"
                    End If
                Next
            ElseIf frmCons.IsMax(0) And tmpTot > (frmCons.GetMax(0) - 0.01) Then
                For tmp = 1 To _iSegments
                    rngRec.Cells(2, tmp).Value = tmpSegs(tmp)
                Next

                For con = 1 To opt.Constraints.GetUpperBound(0)
                    opt.Constraints(con).Weight = opt.Constraints(con).Weight * 0.1
                Next

                For con = 1 To opt.Constraints.GetUpperBound(0)
                    If (opt.Constraints(con).InputCell = 0 And Not (opt.Constraints(con).Type = ConstraintType.Greater)) Then
                        shadowPriceMax = -rngTarget.Cells(1, 1).Value

                        opt.Constraints(con).BoundaryValue = opt.Constraints(con).BoundaryValue + 1
                        opt.RunOptimization(False)

                        shadowPriceMax = shadowPriceMax + rngTarget.Cells(1, 1).Value

                        opt.Constraints(con).BoundaryValue = opt.Constraints(con).BoundaryValue - 1
                        'Dont have negative one sided price
                        If shadowPriceMax > shadowPriceMin Then
                            wks.Cells(row + 2, _iSegments + 3).Value = shadowPriceMax
                            wks.Cells(row + 2, _iSegments + 3).Style = "Currency"
                        End If
                    End If
                Next
            Else
                ' After the For loop above, i equals _iSegments + 1, so column 2 + i is the Total
                ' column.
                wks.Cells(row + 2, 2 + i).Value = "n/a"
                wks.Cells(row + 2, 2 + i).HorizontalAlignment = XlHAlign.xlHAlignCenter
            End If

            '******************
            'Restore original recs

            Diagnostics.Trace.WriteLine("            Resetting original data points")
            Diagnostics.Trace.Flush()

            ' Leaves the recommended efforts as they were before the opportunity-cost runs.
            For i = 1 To _iSegments
                rngRec.Cells(2, i).Value = tmpSegs(i)
            Next

            '*******************
            'Opportunity costs total
            shadowRange = wks.Range(wks.Cells(row + 1, _iSegments + 3), wks.Cells(row + 2, _iSegments + 3))

            ' The total recommended effort and the total opportunity cost are highlighted
            ' together.
            shadowRange.Interior.ColorIndex = 36
            shadowRange.Interior.Pattern = XlPattern.xlPatternSolid
            shadowRange.Interior.PatternColorIndex = XlColorIndex.xlColorIndexAutomatic

            ' The section started at row 9, so the next section starts at row 16.
            row = row + 5
            Diagnostics.Trace.WriteLine("        Finished shadow prices")
            Diagnostics.Trace.Flush()
        End If

        ' With a recommended total of 0, every sensitivity level (a multiple of that total) would
        ' be 0, so the sweep is switched off.
        If shadowPriceMiddle = 0 Then
            frmSetup.cbSensitivity.Checked = False
            MessageBox.Show("Global efforts have converged to 0. Sensitivity analysis cannot be performed under these circumstances and has been skipped.", "Sensitivity Analysis Aborted", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

        If frmSetup.cbSensitivity.Checked = True Then
            Diagnostics.Trace.WriteLine("        Starting sensitivity")
            Diagnostics.Trace.Flush()
            'start sensitivity analysis
            tmpOpt = New Optimizer()
            ' Slot 0 of both arrays is unused. Constraint 1 is the global equality, constraints 2
            ' to _iSegments + 1 keep each segment's effort non-negative, and input cells 1 to
            ' _iSegments are the recommended-effort cells.
            ReDim tmpOpt.Constraints(_iSegments + 1)
            ReDim tmpOpt.InputCells(_iSegments)

            For i = 1 To _iSegments
                Diagnostics.Trace.WriteLine("            Loading local constraint " & CStr(i))
                Diagnostics.Trace.Flush()

                tmpOpt.InputCells(i) = New Optimizer.TInputCell()
                tmpOpt.InputCells(i).wks = rngRec.Worksheet
                ' GetRow(rngRec) + 1 addresses the second row of rngRec, the same cells read as
                ' rngRec.Cells(2, i).
                tmpOpt.InputCells(i).Row = GetRow(rngRec) + 1
                tmpOpt.InputCells(i).Col = GetCol(rngRec) + i - 1

                tmpOpt.Constraints(i + 1) = New Optimizer.TConstraint()
                tmpOpt.Constraints(i + 1).Type = ConstraintType.Greater
                tmpOpt.Constraints(i + 1).BoundaryValue = 0
                tmpOpt.Constraints(i + 1).wks = rngRec.Worksheet
                tmpOpt.Constraints(i + 1).Row = GetRow(rngRec) + 1
                tmpOpt.Constraints(i + 1).Col = GetCol(rngRec) + i - 1
            Next

            Diagnostics.Trace.WriteLine("            Loading global constraints")
            Diagnostics.Trace.Flush()

            tmpOpt.Constraints(1) = New Optimizer.TConstraint()
            tmpOpt.Constraints(1).wks = globalRng.Worksheet
            tmpOpt.Constraints(1).Col = GetCol(globalRng)
            tmpOpt.Constraints(1).Row = GetRow(globalRng)
            ' The global constraint fixes total effort; its BoundaryValue is set per sensitivity
            ' level in the loop below.
            tmpOpt.Constraints(1).Type = ConstraintType.Equal

            tmpOpt.SetTargetCell(rngTarget)

            ' These counts match the filled slots: one global constraint plus one per segment.
            tmpOpt.numCon = _iSegments + 1
            tmpOpt.numIC = _iSegments

            Diagnostics.Trace.WriteLine("            Loaded Constraints")
            Diagnostics.Trace.Flush()

            ' The grid occupies two rows, so the column headers land two rows below and the seven
            ' result rows follow.
            Utils.FormatGrid(wks, row, 2, 7, 2, "Sensitivity Analysis", "Maximum net margins you could achieve for different levels of effort.", 0, "Efforts", "Outcome")

            row = row + 2
            wks.Cells(row, 3).Value = "Effort"
            wks.Cells(row, 4).Value = "Total net margins"
            totRange = wks.Range(wks.Cells(row, 3), wks.Cells(row, 4))

            totRange.Font.Bold = True

            row = row + 1

            'Adding horizontal stuff
            Dim effortLabels() As String

            ' Each label's index equals the loop counter percent, which sets that row's effort
            ' multiple.
            effortLabels = {"None", "-75%", "-50%", "-25%", "Recommended effort", "+25%", "+50%"} 'Implicit that rec is solman


            'For each level of effort find the max net margins....

            For percent As Integer = 0 To 6
                Diagnostics.Trace.WriteLine("            Finding sensitivity solution " & CStr(percent))
                Diagnostics.Trace.Flush()
                ' The level runs from 0 to 1.5 times the recommended total in quarter steps. For
                ' example, with a total of 200 and percent 3, the level is 150.
                effortLevel = percent / 4 * shadowPriceMiddle

                tmpOpt.Constraints(1).BoundaryValue = effortLevel

                ' At the zero level no optimization runs; the efforts are simply zeroed and the
                ' target is read as it stands.
                If percent > 0 Then
                    ' Screen updating is turned off only around the optimization run.
                    applicationObject.ScreenUpdating = False
                    tmpOpt.RunOptimization()
                    applicationObject.ScreenUpdating = True
                Else

                    For tmp = 1 To _iSegments
                        rngRec.Cells(2, tmp).Value = 0.0
                    Next
                End If

                'Now dump this info to the screen
                wks.Cells(row + percent, 2).Value = effortLabels(percent)
                wks.Cells(row + percent, 3).Value = effortLevel
                ' The target is read after the run or after zeroing, so each row pairs an effort
                ' level with its resulting net margin.
                wks.Cells(row + percent, 4).Value = rngTarget.Value
                wks.Cells(row + percent, 4).NumberFormat = "$#,##0.00"
            Next

            Diagnostics.Trace.WriteLine("            Adding Sensitivity chart")
            Diagnostics.Trace.Flush()
            ' The second argument is Charts.Add's After position, which places the chart sheet
            ' after the Diagnostics sheet.
            cht = wb.Charts.Add(, wb.Sheets(1))
            With cht
                .Name = "Sensitivity"
                .ChartType = XlChartType.xlLine

                If frmSetup.cbShadow.Enabled = True And frmSetup.cbShadow.Checked = True Then
                    ' These fixed addresses follow the row arithmetic above. With opportunity
                    ' costs, the headers sit at row 18 and values at rows 19 to 25; without them,
                    ' the headers sit at row 11 and values at rows 12 to 18. Changing any row
                    ' offset above requires changing these addresses too.
                    .SetSourceData(wb.Sheets("Diagnostics").Range("D18:D25"), XlRowCol.xlColumns)
                    .SeriesCollection(1).XValues = "=Diagnostics!R19C3:R25C3"
                Else 'no opportunity costs table
                    .SetSourceData(wb.Sheets("Diagnostics").Range("D11:D18"), XlRowCol.xlColumns)
                    .SeriesCollection(1).XValues = "=Diagnostics!R12C3:R18C3"
                End If

                .HasLegend = False
                Dim border As Object

                ' The line of the single series is drawn with a medium continuous border.
                border = .SeriesCollection(1).Border
                border.ColorIndex = 11
                border.Weight = XlBorderWeight.xlMedium
                border.LineStyle = XlLineStyle.xlContinuous
                border = Nothing

                Dim marker As Object

                marker = .SeriesCollection(1)

                marker.MarkerBackgroundColorIndex = 2
                marker.MarkerForegroundColorIndex = 1
                marker.MarkerStyle = XlMarkerStyle.xlMarkerStyleCircle
                marker.Smooth = True
                marker.MarkerSize = 4

                marker.Shadow = False
                marker = Nothing

                ' Each point is labelled with its value only.
                .SeriesCollection(1).ApplyDataLabels(AutoText:=True, LegendKey:=False, _
                 ShowSeriesName:=False, ShowCategoryName:=False, ShowValue:=True, _
                 ShowPercentage:=False, ShowBubbleSize:=False)

                ' The plot area gets a horizontal two-colour gradient.
                .PlotArea.Fill.TwoColorGradient(Microsoft.Office.Core.MsoGradientStyle.msoGradientHorizontal, 1)
                .PlotArea.Fill.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                .PlotArea.Fill.ForeColor.SchemeColor = 2
                .PlotArea.Fill.BackColor.SchemeColor = 48

                If Not cht Is Nothing Then
                    .HasTitle = True
                    .ChartTitle.Characters.Text = "Total Net Margins"
                    .ChartTitle.Font.Bold = True
                    .ChartTitle.Font.Size = 12
                End If
            End With

            'Restore original data prior to effort sensitivity
            Diagnostics.Trace.WriteLine("            Restoring original recommendations")
            Diagnostics.Trace.Flush()
            ' The sweep left the last level's efforts in rngRec, so the snapshot is written back.
            For i = 1 To _iSegments
                rngRec.Cells(2, i).Value = tmpSegs(i)
            Next

            Diagnostics.Trace.WriteLine("        Finished Sensitivity")
            Diagnostics.Trace.Flush()
        End If

        '*******************
        'Base versus rec
        If frmSetup.cbDiagBaseRec.Checked = True Then
            Diagnostics.Trace.WriteLine("        Started base vs. rec chart")
            Diagnostics.Trace.Flush()
            cht = wb.Charts.Add(, wb.Sheets(1))
            With cht
                .Name = "Scenario"
                .ChartType = XlChartType.xl3DColumnClustered
                .ApplyCustomType(XlChartType.xl3DColumnClustered)
                ' Row 4 supplies the segment categories, rows 5 and 6 become the series, and
                ' column B supplies the series names.
                .SetSourceData(wks.Range(wks.Cells(4, 2), wks.Cells(6, 2 + _iSegments)), XlRowCol.xlRows)
            End With

            'Set color for rec
            cht.SeriesCollection(2).Interior.ColorIndex = 45
            cht.SeriesCollection(1).Interior.ColorIndex = 17 'default for base

            With cht
                .Walls.Fill.TwoColorGradient(Microsoft.Office.Core.MsoGradientStyle.msoGradientHorizontal, 1)
                .Walls.Fill.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                .Walls.Fill.ForeColor.SchemeColor = 2
                .Walls.Fill.BackColor.SchemeColor = 48

                .HasTitle = True
                .ChartTitle.Characters.Text = "Base vs. Recommended Scenario"
                .Axes(XlAxisType.xlCategory, XlAxisGroup.xlPrimary).HasTitle = True
                .Axes(XlAxisType.xlCategory, XlAxisGroup.xlPrimary).AxisTitle.Characters.Text = "Segments"
                .Axes(XlAxisType.xlCategory, XlAxisGroup.xlPrimary).CategoryType = XlCategoryType.xlAutomaticScale

                .Axes(XlAxisType.xlValue, XlAxisGroup.xlPrimary).HasTitle = True
                .Axes(XlAxisType.xlValue, XlAxisGroup.xlPrimary).AxisTitle.Characters.Text = "Effort"
                .Axes(XlAxisType.xlValue, XlAxisGroup.xlPrimary).AxisTitle.Orientation = XlOrientation.xlUpward

                'Segments incremented at each tick between units...
                .Axes(XlAxisType.xlCategory, XlAxisGroup.xlPrimary).TickLabelSpacing = 1
                ' Every category gets its own tick and label, with columns placed between tick
                ' marks.
                .Axes(XlAxisType.xlCategory, XlAxisGroup.xlPrimary).TickMarkSpacing = 1
                .Axes(XlAxisType.xlCategory, XlAxisGroup.xlPrimary).AxisBetweenCategories = True
            End With

            Diagnostics.Trace.WriteLine("        Finished base vs. rec Chart")
            Diagnostics.Trace.Flush()
        End If
        Diagnostics.Trace.WriteLine("    Finished analysis diagnostics")
        Diagnostics.Trace.Flush()
    End Sub

#End Region


End Class
