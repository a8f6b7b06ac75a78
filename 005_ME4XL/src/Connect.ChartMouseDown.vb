' Responds to mouse clicks on an Excel positioning chart, driven by the button and the modifier
' mask (Shift = 1, Ctrl adds 2). Shift-left-click on a product series highlights the markers and
' copies that product's coordinates into scratch cells on the "Positioning Chart Data" sheet.
' Shift-left-click elsewhere converts the pixel position to axis values and moves the last series
' there. Shift-Ctrl-left-click opens a view dialog and may add a chart. Every handled path ends by
' recomputing market share over the respondent count in J6 and writing it through
' Positioning.ReplaceMktText. Paths share state only through sheet cells: F6 (map kind), F7
' (choice rule), G3 (selected product index) and J1 (new product name).
Option Strict Off
Option Explicit On

Imports MECommands = Microsoft.Office.Interop.Excel

Partial Public Class Connect

#Region "handlers"
    Sub poscharts_MouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        Dim myX As Double
        Dim myY As Double
        Dim myElementID As Integer
        Dim myArg1 As Integer
        Dim myArg2 As Integer
        Dim myPositioning As New Positioning

        Trace.WriteLine("    Entering MouseDown")
        Trace.Flush()
        Trace.WriteLine("    Button = " & Button)
        Trace.Flush()
        Trace.WriteLine("    Shift  = " & Shift)
        Trace.Flush()

        ' Both comparisons are evaluated because And does not short-circuit. Shift = 1 means Shift
        ' alone, so Shift+Ctrl (3) falls through to the next branch.
        If Button = 1 And Shift = 1 Then
            ' Shift-click editing is only handled on preference maps. A sheet marked "perceptual"
            ' in F6 exits before any cell or chart is touched.
            If applicationObject.ActiveWorkbook.Sheets("Positioning Chart Data").Cells(6, 6).Value = "perceptual" Then
                Trace.WriteLine("    Shift-click, Not preference map... leaving")
                Trace.Flush()
                Return
            End If
            Trace.WriteLine("        Handling Shift-LeftClick")
            Trace.Flush()
            ' Before Excel 12, an unmaximized chart is switched to size with the window and the
            ' handler returns. The user must click again to act on the resized chart, because
            ' pixel-to-axis mapping depends on the window layout.
            If applicationObject.ActiveChart.SizeWithWindow = False And applicationObject.Version < 12 Then
                Trace.WriteLine("        Handling Shift-LeftClick's auto-maximize with return")
                Trace.Flush()
                applicationObject.ActiveChart.SizeWithWindow = True
                Return
            ElseIf applicationObject.Version >= 12 And applicationObject.Version < 13 Then
                Trace.WriteLine("        Alert user about no ActiveChart.SizeWithWindow ?")
                Trace.Flush()
                If bAlertMarketShare2007 = True Then
                    Trace.WriteLine("            yes")
                    Trace.Flush()
                    Dim myMessageForm As New frmPositioning2007Message
                    myMessageForm.ShowDialog()
                    bAlertMarketShare2007 = False
                Else
                    Trace.WriteLine("            no")
                    Trace.Flush()
                End If
            Else
                Trace.WriteLine("        Version < 12, no warning")
                Trace.Flush()
            End If
            Trace.WriteLine("        Handling Shift-LeftClick, already maximized")
            Trace.Flush()

            myX = X
            myY = Y
            ' GetChartElement fills the three ByRef variables. For a series or data label, myArg1
            ' is the 1-based series index used below.
            applicationObject.ActiveChart.GetChartElement(X, Y, myElementID, myArg1, myArg2)

            ' Series 1 through globalBrands+1 count as products, e.g. globalBrands = 4 accepts
            ' indexes 1 to 5. Any other element or index takes the move-point branch instead.
            If (myElementID = MECommands.XlChartItem.xlSeries Or myElementID = MECommands.XlChartItem.xlDataLabel) And myArg1 <= globalBrands + 1 And myArg1 > 0 Then
                ' clicking on a data label or a series
                Trace.WriteLine("        Handling Shift-LeftClick, already maximized, on a datalabel or a series")
                Trace.Flush()
                Trace.WriteLine("        Computing inner product matrix (products x preferences)")
                Trace.Flush()
                ' The inner product matrix is refreshed before the share loop below, which calls
                ' IsPrefered or CalculatePij for each respondent.
                CalculateInnerProduct()
                Trace.WriteLine("            ...done.")
                Trace.Flush()

                Dim mySeries As Object
                Dim oldPositionX As Double
                Dim oldPositionY As Double
                Dim newPositionX As Double
                Dim newPositionY As Double
                Dim i As Integer
                Dim sum As Double

                Dim prefered As Boolean
                ' Series i corresponds to data row i-1, e.g. series 3 reads B2:D2. Every product
                ' series gets the same marker color and size, whether or not it was clicked.
                For i = 2 To globalBrands + 1
                    Trace.WriteLine("        Checking series " & i & " of " & globalBrands)
                    Trace.Flush()
                    mySeries = applicationObject.ActiveChart.SeriesCollection(i)
                    If i = myArg1 Then
                        Trace.WriteLine("            ... which is the magic series")
                        Trace.Flush()
                        ' G3 keeps the clicked product's index (series index minus one). The move
                        ' branch later passes it to RecalculateInnerProduct, so a product must be
                        ' selected before a point is moved.
                        applicationObject.ActiveWorkbook.Worksheets("Positioning Chart Data").Cells(3, 7).Value = myArg1 - 1 'temporary change of color would cause metrics to be recalculated  
                        mySeries.MarkerBackgroundColorIndex = 3
                        mySeries.MarkerForegroundColorIndex = 45
                        mySeries.MarkerSize = 7
                        oldPositionX = applicationObject.ActiveWorkbook.Worksheets("Positioning Chart Data").Cells(i - 1, 2).Value
                        oldPositionY = applicationObject.ActiveWorkbook.Worksheets("Positioning Chart Data").Cells(i - 1, 3).Value
                        applicationObject.ActiveWorkbook.Worksheets("Positioning Chart Data").Cells(1, 7) = oldPositionX
                        applicationObject.ActiveWorkbook.Worksheets("Positioning Chart Data").Cells(2, 7) = oldPositionX
                        applicationObject.ActiveWorkbook.Worksheets("Positioning Chart Data").Cells(1, 8) = oldPositionY
                        applicationObject.ActiveWorkbook.Worksheets("Positioning Chart Data").Cells(2, 8) = oldPositionY
                        Trace.WriteLine("        writing out all three coordinates")
                        Trace.Flush()
                        applicationObject.ActiveWorkbook.Worksheets("Positioning Chart Data").Cells(1, 7).Value = applicationObject.ActiveWorkbook.Worksheets("Positioning Chart Data").Cells(i - 1, 2).Value
                        applicationObject.ActiveWorkbook.Worksheets("Positioning Chart Data").Cells(2, 7).Value = applicationObject.ActiveWorkbook.Worksheets("Positioning Chart Data").Cells(i - 1, 2).Value
                        applicationObject.ActiveWorkbook.Worksheets("Positioning Chart Data").Cells(1, 8).Value = applicationObject.ActiveWorkbook.Worksheets("Positioning Chart Data").Cells(i - 1, 3).Value
                        applicationObject.ActiveWorkbook.Worksheets("Positioning Chart Data").Cells(2, 8).Value = applicationObject.ActiveWorkbook.Worksheets("Positioning Chart Data").Cells(i - 1, 3).Value
                        applicationObject.ActiveWorkbook.Worksheets("Positioning Chart Data").Cells(1, 9).Value = applicationObject.ActiveWorkbook.Worksheets("Positioning Chart Data").Cells(i - 1, 4).Value
                        applicationObject.ActiveWorkbook.Worksheets("Positioning Chart Data").Cells(2, 9).Value = applicationObject.ActiveWorkbook.Worksheets("Positioning Chart Data").Cells(i - 1, 4).Value
                        ' J1 holds the new point's label. The move branch reads it back for
                        ' tracing.
                        applicationObject.ActiveWorkbook.Worksheets("Positioning Chart Data").Cells(1, 10) = "New " & applicationObject.ActiveChart.SeriesCollection(myArg1).Name
                        ' K1 and L1 receive the starting x and y of the new position, equal to the
                        ' current ones at this point.
                        newPositionX = applicationObject.ActiveWorkbook.Worksheets("Positioning Chart Data").Cells(i - 1, 2).Value
                        applicationObject.ActiveWorkbook.Worksheets("Positioning Chart Data").Cells(1, 11) = newPositionX
                        newPositionY = applicationObject.ActiveWorkbook.Worksheets("Positioning Chart Data").Cells(i - 1, 3).Value
                        applicationObject.ActiveWorkbook.Worksheets("Positioning Chart Data").Cells(1, 12) = newPositionY
                        Trace.WriteLine("            ... and we're done with the magic series")
                        Trace.Flush()

                    Else
                        mySeries.MarkerBackgroundColorIndex = 3
                        mySeries.MarkerForegroundColorIndex = 45
                        mySeries.MarkerSize = 7
                    End If
                Next i
                sum = 0
                ' F7 selects the share rule: "firstchoice" counts respondents for whom IsPrefered
                ' is true; anything else sums the probabilities from CalculatePij.
                If applicationObject.ActiveWorkbook.Worksheets("Positioning Chart Data").Cells(7, 6).Value = "firstchoice" Then
                    prefered = True
                Else
                    prefered = False
                End If
                ' J6 gives the respondent count. After the loop, i equals that count, so sum / i
                ' is the average. Example: J6 = 200 with 50 first choices gives 50/200 = 25.00%.
                ' With J6 = 0 the loop never runs and the division is 0/0.
                For i = 0 To applicationObject.ActiveWorkbook.Worksheets("Positioning Chart Data").Cells(6, 10).Value - 1
                    If prefered Then
                        If IsPrefered(i) = True Then
                            sum = sum + 1
                        End If
                    Else
                        sum = sum + CalculatePij(i)
                    End If
                Next i
                Trace.WriteLine("            Computed new market share")
                Trace.Flush()
                myPositioning.ReplaceMktText(applicationObject, "Market Share = " & Format((sum / i), "0.00%"))
            Else 'shift-click on something not a product
                Trace.WriteLine("        Handling Shift-LeftClick, already maximized, not on a product")
                Trace.Flush()
                Dim mySeries As Object
                Dim myZoom As Double
                Dim myPointSize As Double
                Dim myX_VAL As Double
                Dim myY_VAL As Double
                Dim i As Integer
                Dim sum As Double
                Dim seriesNumber As Integer
                Dim seriesName As String
                Dim seriesFormula As String
                Dim seriesXRange As String
                Dim seriesYRange As String
                Dim seriesLeftParen As Integer

                ' Zoom is a percentage, so 100 becomes 1. PointsPerPixel converts the pixel click
                ' position to points before undoing the zoom.
                myZoom = applicationObject.ActiveWindow.Zoom / 100
                myPointSize = PointsPerPixel()
                With applicationObject.ActiveChart
                    ' Linear map from the click's point offset inside the plot area to the
                    ' category axis range. Example: axis 0 to 10, inner width 200, click 100
                    ' points right of the inner left edge gives 0 + 10 * 100/200 = 5.
                    myX_VAL = .Axes(MECommands.XlAxisType.xlCategory).MinimumScale + _
                            (.Axes(MECommands.XlAxisType.xlCategory).MaximumScale - .Axes(MECommands.XlAxisType.xlCategory).MinimumScale) * _
                            ((X * myPointSize / myZoom) - (.PlotArea.InsideLeft + .ChartArea.Left)) / _
                            .PlotArea.InsideWidth
                    ' Same mapping on the value axis, but measured as 1 minus the fraction,
                    ' because screen Y grows downward while axis values grow upward.
                    myY_VAL = .Axes(MECommands.XlAxisType.xlValue).MinimumScale + _
                            (.Axes(MECommands.XlAxisType.xlValue).MaximumScale - .Axes(MECommands.XlAxisType.xlValue).MinimumScale) * _
                            (1 - ((Y * myPointSize / myZoom) - (.PlotArea.InsideTop + .ChartArea.Top)) / _
                            .PlotArea.InsideHeight)
                End With

                Trace.WriteLine("            Point at (" & myX_VAL & "," & myY_VAL & ")")
                Trace.Flush()

                ' The last series in the collection is treated as the movable new product.
                seriesNumber = applicationObject.ActiveChart.SeriesCollection.Count

                seriesName = applicationObject.ActiveWorkbook.Worksheets("Positioning Chart Data").Cells(1, 10).Value
                Trace.WriteLine("            Series (" & seriesNumber & ")name " & seriesName)
                Trace.Flush()

                mySeries = applicationObject.ActiveChart.SeriesCollection(seriesNumber)
                seriesFormula = CStr(mySeries.FormulaLocal)
                Trace.WriteLine("            Formula " & seriesFormula)
                Trace.Flush()

                'example formula = '=SERIES("cVk",'Positioning Chart Data'!$B$1,'Positioning Chart Data'!$D$1,8)
                seriesLeftParen = (seriesFormula.IndexOf("!"))

                seriesXRange = CStr(Mid((mySeries.FormulaLocal), seriesLeftParen + 32, 9))
                seriesYRange = CStr(Mid((mySeries.FormulaLocal), seriesLeftParen + 67, 9))

                Trace.WriteLine("            => (" & seriesXRange & ", " & seriesYRange & ")")
                Trace.Flush()

                ' Writing into the first cell of each referenced range moves the series point on
                ' the chart.
                applicationObject.ActiveWorkbook.Worksheets("Positioning Chart Data").Range(seriesXRange).Cells(1, 1).Value = myX_VAL
                applicationObject.ActiveWorkbook.Worksheets("Positioning Chart Data").Range(seriesYRange).Cells(1, 1).Value = myY_VAL
                Trace.WriteLine("            Updated worksheet with location of new point")
                Trace.Flush()

                ' The stored product index in G3 identifies which product's row of the inner
                ' product matrix to rebuild at the new location.
                RecalculateInnerProduct(applicationObject.ActiveWorkbook.Worksheets("Positioning Chart Data").Cells(3, 7).Value)
                Trace.WriteLine("            Recalculated inner product matrix for new product location")
                Trace.Flush()
                Dim prefered As Boolean
                If applicationObject.ActiveWorkbook.Worksheets("Positioning Chart Data").Cells(7, 6).Value = "firstchoice" Then
                    prefered = True
                Else
                    prefered = False
                End If
                ' sum starts at 0 from its declaration. The same rule and averaging as the product
                ' branch apply here.
                For i = 0 To applicationObject.ActiveWorkbook.Worksheets("Positioning Chart Data").Cells(6, 10).Value - 1
                    If prefered Then
                        If IsPrefered(i) = True Then
                            sum = sum + 1
                        End If
                    Else
                        sum = sum + CalculatePij(i)
                    End If
                Next i
                Trace.WriteLine("            Computed new market share")
                Trace.Flush()
                myPositioning.ReplaceMktText(applicationObject, "Market Share = " & Format((sum / i), "0.00%"))
                Trace.WriteLine("            Displayed market share")
                Trace.Flush()
            End If
        ElseIf Button = 1 And Shift = 3 Then 'Shift-Control left mouse click
            Trace.WriteLine("        Handling Shift-Ctrl-LeftClick")
            Trace.Flush()
            ' The dialog's radio buttons start from the current F7 rule, and both checkboxes start
            ' checked.
            Dim myForm As New frmPositioningView
            Trace.WriteLine("          Created Dialog")
            Trace.Flush()
            Try
                If applicationObject.ActiveWorkbook.Worksheets("Positioning Chart Data").Cells(7, 6).Value = "firstchoice" Then
                    Trace.WriteLine("            First Choice checked")
                    Trace.Flush()
                    myForm.radioFirstChoice.Checked = True
                Else
                    Trace.WriteLine("            Share of Preference checked")
                    Trace.Flush()
                    myForm.radioShare.Checked = True
                End If
                Trace.WriteLine("          Setting check boxes")
                Trace.Flush()
                myForm.cbAttributes.Checked = True
                myForm.cbPreferences.Checked = True
                Trace.WriteLine("          Pre-dialog")
                Trace.Flush()
                myForm.ShowDialog()
                Trace.WriteLine("          Post-dialog")
                Trace.Flush()
            Catch ex As Exception
                Trace.WriteLine("          Unable to show dialog box")
                Trace.WriteLine(ex.ToString)
                Trace.WriteLine(ex.StackTrace)
                Trace.Flush()
            End Try
            ' The radio state is written back to F7 even if showing the dialog failed. If the
            ' failure came before a radio was set, neither is checked, so F7 becomes "sharepref".
            If myForm.radioFirstChoice.Checked Then
                applicationObject.ActiveWorkbook.Worksheets("Positioning Chart Data").Cells(7, 6).Value = "firstchoice"
            Else
                applicationObject.ActiveWorkbook.Worksheets("Positioning Chart Data").Cells(7, 6).Value = "sharepref"
            End If
            ' A new chart is added only when the dialog closed with AddingNewChart. The mode
            ' argument becomes 3 when I6 holds 3 and 1 otherwise.
            If myForm.CloseAction = frmPositioningView.ClosingType.AddingNewChart Then
                Dim chartPositioning As New Positioning
                Dim myReturn As Integer
                If applicationObject.ActiveWorkbook.Worksheets("Positioning Chart Data").Cells(6, 9).Value = 3 Then
                    myReturn = 3
                Else
                    myReturn = 1
                End If
                chartPositioning.AddNewChart(applicationObject, Me, myReturn, myForm.cbAttributes.Checked, myForm.cbPreferences.Checked)
            End If
            Trace.WriteLine("Setting globalKillRightClickMenu = true")
            ' The flag is set on every Shift-Ctrl path, whether or not a chart was added.
            globalKillRightClickMenu = True

            Dim i As Integer
            Dim sum As Double
            sum = 0
            ' F7 is re-read on each iteration, so the share uses the rule just chosen in the
            ' dialog. As above, i ends equal to J6 for the average.
            For i = 0 To applicationObject.ActiveWorkbook.Worksheets("Positioning Chart Data").Cells(6, 10).Value - 1
                If applicationObject.ActiveWorkbook.Worksheets("Positioning Chart Data").Cells(7, 6).Value = "firstchoice" Then
                    If IsPrefered(i) = True Then
                        sum = sum + 1
                    End If
                Else
                    sum = sum + CalculatePij(i)
                End If
            Next i
            Trace.WriteLine("            Computed new market share")
            Trace.Flush()
            myPositioning.ReplaceMktText(applicationObject, "Market Share = " & Format((sum / i), "0.00%"))
        Else
            ' Any other button and modifier combination is only logged.
            Trace.WriteLine("        Handling something else:  button = " & Button & ", shift = " & Shift)
            Trace.Flush()
        End If
    End Sub
#End Region

End Class
