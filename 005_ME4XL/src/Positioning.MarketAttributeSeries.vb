' Builds the series of an Excel positioning chart from cells on the 'Positioning Chart Data'
' sheet, working through late-bound chart objects. Chart_Format scales both axes symmetrically
' around zero so that one unit has the same length horizontally and vertically, and it removes
' gridlines and tick labels. AddMarketSeries appends one new market series.
' AddAttributeSeries_MDPREM reformats series that must already exist, one per attribute. Both
' methods use thisIter to pick which worksheet columns act as x and y, so the same data can be
' shown as three two-dimensional views.
Imports Microsoft.Office.Interop

Partial Public Class Positioning

#Region "sub my_Positioning_Chart_Format_CHARTAREA"
    Public Sub Chart_Format(ByRef varchart As Object)

        ' Both values start at 1 and only the longer side's value changes, so the shorter side's
        ' axis always spans -1 to 1.
        Dim i_ChartWidth, i_ChartHeight2 As Double
        i_ChartWidth = 1  'leave it here
        i_ChartHeight2 = 1

        ' Example: a 600 by 400 chart area gives i_ChartWidth 1.5, so the category axis runs from
        ' -1.5 to 1.5 and the value axis from -1 to 1. A square area leaves both at 1.
        If varchart.ChartArea.Width > varchart.ChartArea.Height Then
            i_ChartWidth = varchart.ChartArea.Width / varchart.ChartArea.Height
        Else
            i_ChartHeight2 = varchart.ChartArea.Height / varchart.ChartArea.Width
        End If

        With varchart.Axes(Excel.XlAxisType.xlCategory)
            .HasMajorGridlines = False
            .HasMinorGridlines = False
            ' The scale limits come from the chart's shape rather than the data, so tick labels
            ' and gridlines are hidden.
            .TickLabelPosition = Excel.Constants.xlNone
            .MinimumScale = -i_ChartWidth
            .MaximumScale = i_ChartWidth
        End With
        With varchart.Axes(Excel.XlAxisType.xlValue)
            .HasMajorGridlines = False
            .HasMinorGridlines = False
            .TickLabelPosition = Excel.Constants.xlNone
            .MinimumScale = -i_ChartHeight2
            .MaximumScale = i_ChartHeight2
        End With
        ' Palette index 2 for both the fill and the pattern gives a solid single-colour plot area.
        With varchart.PlotArea.Interior
            .ColorIndex = 2
            .PatternColorIndex = 2
            .Pattern = Excel.XlPattern.xlPatternSolid
        End With
        varchart.HasLegend = False 'a function of Excel, legend
        varchart.SizeWithWindow = True 'resizes the chart when the user resizes the window

    End Sub
#End Region

#Region "Sub my_Positioning_Chart_Create_MARKETSERIES"
    ''' <summary>
    ''' Each call appends another series to varchart. thisIter chooses the column pair only when
    ''' dimIterations is not 1.
    ''' </summary>
    Public Sub AddMarketSeries(ByRef varchart As Object, ByVal thisIter As Integer, ByVal dimIterations As Integer)

        Trace.WriteLine("P_AMS00100:  Creating Market Share series")
        Trace.Flush()

        Dim seriesThis As Object = varchart.SeriesCollection.NewSeries()

        Trace.WriteLine("P_AMS00110:  Created new Market Share series")
        Trace.Flush()

        ' R1C10 and J1 name the same cell. The A1 form is tried only if the R1C1 form throws, and
        ' if both fail the series keeps its default name.
        Dim b_ThrowError As Boolean = True
        Try
            seriesThis.Name = "='Positioning Chart Data'!R1C10"
            b_ThrowError = False
            Trace.WriteLine("            named it (RC)")
            Trace.Flush()
        Catch Quack As Exception
            'do nothing
        End Try
        Try
            If b_ThrowError = True Then
                seriesThis.Name = "='Positioning Chart Data'!J1"
                Trace.WriteLine("            named it (J1)")
                Trace.Flush()

            End If
        Catch Quack2 As Exception
            'do nothing
        End Try

        ' Palette index 3 is used for both the markers and the dash-dot line.
        seriesThis.MarkerBackgroundColorIndex = Excel.XlColorIndex.xlColorIndexNone
        seriesThis.MarkerForegroundColorIndex = 3
        Trace.WriteLine("            Set marker color")
        Trace.Flush()

        seriesThis.Border.LineStyle = Excel.XlLineStyle.xlDashDot
        seriesThis.Border.ColorIndex = 3
        seriesThis.Border.Weight = Excel.XlBorderWeight.xlHairline
        Trace.WriteLine("            Set line style")
        Trace.Flush()

        seriesThis.MarkerStyle = Excel.XlMarkerStyle.xlMarkerStylePlus
        seriesThis.MarkerSize = 6
        Trace.WriteLine("            Set marker style")
        Trace.Flush()

        If dimIterations <> 1 Then
            Select Case thisIter
                Case 1
                    seriesThis.XValues = "='Positioning Chart Data'!R1C7:R2C7"
                    seriesThis.Values = "='Positioning Chart Data'!R1C8:R2C8"
                Case 2
                    seriesThis.XValues = "='Positioning Chart Data'!R1C7:R2C7"
                    seriesThis.Values = "='Positioning Chart Data'!R1C9:R2C9"
                Case 3
                    seriesThis.XValues = "='Positioning Chart Data'!R1C8:R2C8"
                    seriesThis.Values = "='Positioning Chart Data'!R1C9:R2C9"
            End Select
        Else
            seriesThis.XValues = "='Positioning Chart Data'!R1C7:R2C7"
            seriesThis.Values = "='Positioning Chart Data'!R1C8:R2C8"
        End If

        Trace.WriteLine("P_AMS00400:  Set values")
        Trace.Flush()
    End Sub
#End Region

#Region "Sub my_Positioning_Chart_Create_ ATTRIBUTESx SERIES_MDPREM"
    ''' <summary>
    ''' Series iplotit + prefoff must already be in varchart, because indexing a missing series
    ''' throws outside any Try.
    ''' </summary>
    Public Sub AddAttributeSeries_MDPREM(ByRef varchart As Object, ByVal thisIter As Integer, ByVal np As Integer, ByVal ns As Integer, ByVal prefoff As Integer)

        Dim seriesNew As Object
        Dim seriesLabel As Object

        'plotting the attribute's ideal direction
        For iplotit As Integer = ns + 1 To ns + np 'start after attributes...
            seriesNew = varchart.SeriesCollection(iplotit + prefoff)
            Dim b_ThrowError As Boolean = True
            Try
                seriesNew.Name = "='Positioning Chart Data'!R" & CStr(iplotit * 2 - (ns + 1)) & "C1"
                b_ThrowError = False
            Catch Quack As Exception

            End Try
            Try
                If b_ThrowError = True Then
                    seriesNew.Name = "='Positioning Chart Data'!A" & CStr(iplotit * 2 - (ns + 1))
                End If
            Catch Quack2 As Exception
                'do nothing
            End Try
            ' Iteration 1 plots B against C, 2 plots B against D, and 3 plots C against D. Each
            ' range is written with the lower row first but covers both rows. Any other thisIter
            ' leaves the series data as it was.
            Select Case thisIter
                Case 1
                    seriesNew.XValues = "='Positioning Chart Data'!R" & CStr(iplotit * 2 - (ns)) & "C2:R" & CStr(iplotit * 2 - (ns + 1)) & "C2"
                    seriesNew.Values = "='Positioning Chart Data'!R" & CStr(iplotit * 2 - (ns)) & "C3:R" & CStr(iplotit * 2 - (ns + 1)) & "C3"
                Case 2
                    seriesNew.XValues = "='Positioning Chart Data'!R" & CStr(iplotit * 2 - (ns)) & "C2:R" & CStr(iplotit * 2 - (ns + 1)) & "C2"
                    seriesNew.Values = "='Positioning Chart Data'!R" & CStr(iplotit * 2 - (ns)) & "C4:R" & CStr(iplotit * 2 - (ns + 1)) & "C4"
                Case 3
                    seriesNew.XValues = "='Positioning Chart Data'!R" & CStr(iplotit * 2 - (ns)) & "C3:R" & CStr(iplotit * 2 - (ns + 1)) & "C3"
                    seriesNew.Values = "='Positioning Chart Data'!R" & CStr(iplotit * 2 - (ns)) & "C4:R" & CStr(iplotit * 2 - (ns + 1)) & "C4"

            End Select
            'kinda anachronistic that we rely on an incluse -1 but ok...

            Try
                ' Labels first show the series name on both points. The label of point 2 is then
                ' deleted, so only the point from the attribute's first row carries its name.
                seriesNew.ApplyDataLabels(Excel.XlDataLabelsType.xlDataLabelsShowLabel, False, True, False, True, False, False, False, False, " ") '20120514: turned into direct operations because otherwise the datalabels do not show correctly after loading 
                seriesLabel = seriesNew.Points(2) '20120514: turned into direct operations because otherwise the datalabels do not show correctly after loading 
                seriesLabel.DataLabel.Delete '20120514: turned into direct operations because otherwise the datalabels do not show correctly after loading  
                seriesLabel = seriesNew.Points(1) '20120514: turned into direct operations because otherwise the datalabels do not show correctly after loading 
                seriesLabel.DataLabel.Font.ColorIndex = 5 '20120514: turned into direct operations because otherwise the datalabels do not show correctly after loading 

                With seriesNew.Border
                    .ColorIndex = 5
                    .Weight = Excel.XlBorderWeight.xlThin
                    .LineStyle = Excel.XlLineStyle.xlContinuous
                End With

                ' With markers switched off, the attribute shows as a plain thin continuous line
                ' in palette index 5, matching its label.
                With seriesNew
                    .MarkerBackgroundColorIndex = Excel.Constants.xlNone
                    .MarkerForegroundColorIndex = 5
                    .MarkerStyle = Excel.XlMarkerStyle.xlMarkerStyleNone
                    .Smooth = False
                    .MarkerSize = 5
                    .Shadow = False
                End With

            Catch X As Exception
                'why is this condition generated?
                Trace.WriteLine("    EXCEPTION:  unable to format labels for series")
                ' Only a log entry is written. Formatting steps after the failing one stay
                ' unapplied for this series, and the loop goes on to the next attribute.
                Trace.Flush()
            End Try

        Next
    End Sub
#End Region

End Class
