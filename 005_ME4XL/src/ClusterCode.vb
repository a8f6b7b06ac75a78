' Draws a cluster dendrogram on a new Excel chart sheet from text boxes and line shapes rather
' than chart series. DrawDendogram takes a label for each column (clustIndex), the 1-based merge
' rank of each column (clustUnit) and merge distances (clustDist), and inverts the ranks into
' unitOrd so merges can be walked in rank order. The working arrays cellIndex and cellDist hold
' each column's current horizontal slot and drawn height, so every bracket starts where earlier
' brackets ended. Shape positions are points measured down from the chart area's top, so heights
' are subtracted from the bottom line b.
Imports System.Web.Services
Imports System.Diagnostics
Imports System.Windows.Forms
Imports System.Math
Imports System.Reflection
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel

Partial Public Class Cluster

    'color constants

    Public Sub DrawDendogram(ByRef applicationObject As Object, ByRef wb As Object, ByRef wks As Object, _
                    ByVal nclust As Integer, ByVal clustIndex() As Integer, ByVal clustUnit() As Integer, _
                    ByVal clustDist() As Double)
        Trace.WriteLine("        CLUDD 00100")
        Trace.Flush()

        Dim unitOrd(nclust) As Integer 'order of objects on the graph, one object per cell
        Dim cellIndex(nclust) As Single 'horizontal position of objects
        Dim cellDist(nclust) As Double 'distance of objects from the bottom of the graph
        Dim x As Single

        'define the chart
        Dim chart As Object
        Dim ch, t, l, b, r, leftGraph, scale, mid As Single
        Dim poleVert, maxDist, distHeight, indexHeight As Double
        Dim pole As Object
        Dim j, k As Integer

        Dim msg As String = "    Creating Dendogram worksheet "
        msg &= Now.ToString("H:mm:ss:ffff")
        Trace.WriteLine(msg)
        Trace.Flush()
        ' Before is omitted and After is wks, so the new chart sheet is placed right after wks.
        chart = wb.Charts.Add(Missing.Value, wks)
        chart.ChartType = Microsoft.Office.Interop.Excel.XlChartType.xlXYScatter
        chart.Location(Microsoft.Office.Interop.Excel.XlChartLocation.xlLocationAsNewSheet)

        'clear the chart - otherwise multiple graphs could accumulate in the same sheet
        Trace.WriteLine("        CLUDD 00200")
        Trace.Flush()
        ' Deleting from the highest index down keeps the remaining indices valid while series are
        ' removed.
        For j = chart.SeriesCollection.Count To 1 Step -1
            If Not (IsNothing(chart.SeriesCollection(j))) Then chart.SeriesCollection(j).Delete()
        Next
        msg = "    ... cleared chart "
        msg &= Now.ToString("H:mm:ss:ffff")
        Trace.WriteLine(msg)
        Trace.Flush()

        r = chart.ChartArea.Width
        ch = chart.ChartArea.Height
        Trace.WriteLine("        CLUDD 00300A")
        Trace.Flush()
        ' One unit, scale, sets both the column spacing and the vertical step. For example, a
        ' height of 400 gives b = 360, and with 5 clusters scale = (324 - 40) / 4 = 71.
        b = ch * 0.9
        scale = (b * 0.9 - 40) / (nclust - 1)
        leftGraph = r / 2 - nclust / 2 * scale
        leftGraph = r / 20

        Trace.WriteLine("       height=" & ch)
        Trace.WriteLine("       width =" & r)
        Trace.WriteLine("       scale =" & scale)
        Trace.WriteLine("       bottom=" & b)
        Trace.WriteLine("       left  =" & leftGraph)
        Trace.Flush()

        For j = 0 To nclust - 1
            cellIndex(j) = j
            cellDist(j) = 0
            ' clustUnit must hold each value 1..nclust once, so that unitOrd(rank - 1) gives the
            ' column that merges at that rank.
            unitOrd(clustUnit(j) - 1) = j
        Next

        Trace.WriteLine("        CLUDD 00400")
        Trace.Flush()
        applicationObject.ScreenUpdating = True
        chart.Name = "Dendogram"

        '2-3. Draw the dendogram using Excel objects

        'Write the axis labels
        Trace.WriteLine("    Drawing Dendogram " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        pole = chart.Shapes.AddTextbox(MsoTextOrientation.msoTextOrientationUpward, colorIndexGreen, chart.ChartArea.Height / 3, _
                colorIndexOtherGrey, chart.ChartArea.Height / 3)
        pole.TextFrame.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
        pole.TextFrame.Characters.Text = "Distance"

        Trace.WriteLine("        CLUDD 00500A")
        Trace.Flush()

        'Write the X label
        pole = chart.Shapes.AddTextbox(MsoTextOrientation.msoTextOrientationHorizontal, chart.ChartArea.Width / 3, ch - 20, _
                chart.ChartArea.Width / 3, 20)
        ' From here on, every cluster label and line is offset from this left edge, which is r /
        ' 20 + 200 points.
        leftGraph += 200
        pole.TextFrame.Characters.Text = "Cluster ID"
        pole.TextFrame.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

        'Write the cluster labels
        Trace.WriteLine("        CLUDD 00600")
        Trace.Flush()
        ' r now holds the column spacing, since the chart width is no longer needed.
        r = scale
        For j = 0 To nclust - 1
            l = leftGraph + j * r
            Trace.WriteLine("        CLUDD 00610A")
            Trace.Flush()
            t = ch - 36
            Trace.WriteLine("         Adding cluster label " & j & "@" & l & "," & t & ": " & clustIndex(j))
            Trace.Flush()
            pole = chart.Shapes.AddTextbox(MsoTextOrientation.msoTextOrientationHorizontal, l - 8, t, colorIndexOtherGrey, 12)
            ' Column j is labelled with clustIndex(j), matching its starting slot cellIndex(j) =
            ' j.
            pole.TextFrame.Characters.Text = clustIndex(j)
            pole.TextFrame.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            pole.TextFrame.AutoSize = True
        Next

        'Write the Y label
        Trace.WriteLine("        CLUDD 00700")
        Trace.Flush()
        poleVert = (pole.Height * 3) / 4
        poleVert = 0

        For j = 0 To nclust - 2
            Trace.WriteLine("        CLUDD 00800" & j)
            Trace.Flush()
            l = leftGraph - 2.5 * scale
            Trace.WriteLine("        CLUDD 00810A")
            Trace.Flush()
            ' Distance labels sit in a fixed column 20 points from the left, right-aligned in a
            ' 100-point box.
            l = 20

            ' The height is the mean of a distance-scaled height and a rank-scaled height (j + 1)
            ' * scale. With scale 10, 3 clusters and distances 2 then 6, maxDist is 6 - 1 = 5.
            ' Merge 0 gives (4 + 10) / 2 = 7 and merge 1 gives (20 + 20) / 2 = 20.
            maxDist = clustDist(unitOrd(nclust - 2)) - clustDist(unitOrd(0)) / 2
            distHeight = scale * (nclust - 1) * (clustDist(unitOrd(j)) - clustDist(unitOrd(0)) / 2) / maxDist
            indexHeight = (j + 1) * scale
            Trace.Write("XYZ-alg: Adding height label " & distHeight & "+" & indexHeight & ")/2=" & (distHeight + indexHeight) / 2)
            ' At the last merge both heights equal scale * (nclust - 1), so the top bracket always
            ' lies that far above b.
            t = b - (distHeight + indexHeight) / 2
            Trace.WriteLine(", =" & t)
            Trace.Flush()

            Trace.WriteLine("        CLUDD 00850")
            Trace.Flush()
            ' The format adds thousands separators and two decimals, so 1234.5 shows as 1,234.50.
            msg = String.Format("{0:#,###.00}", clustDist(unitOrd(j)))

            Trace.WriteLine("         Adding cluster distance " & j & "@" & l & "," & t & ": " & msg)
            Trace.Flush()
            ' Placing the box 8 points above t centres the text near the bracket line it labels.
            pole = chart.Shapes.AddTextbox(MsoTextOrientation.msoTextOrientationHorizontal, l, t - 8, 100, 20)

            pole.TextFrame.Characters.Text = msg
            pole.TextFrame.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight '-4152
        Next

        For j = 0 To nclust - 2
            Trace.WriteLine("         Drawing cluster at height " & j & " " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()

            ' Because unitOrd inverts clustUnit, x here is j + 1.
            x = clustUnit(unitOrd(j))

            ' Scans left from the merging column, starting at the column itself, to the nearest
            ' column with a later rank. That column is the partner the bracket joins.
            For k = unitOrd(j) To 0 Step -1
                If clustUnit(k) > x Then Exit For
            Next
            ' When no later-ranked column lies to the left, the loop ends with k = -1, and the
            ' partner falls back to column 0.
            If k < 0 Then k = 0

            Trace.WriteLine("        CLUDD 01100A" & j)
            Trace.Flush()

            maxDist = clustDist(unitOrd(nclust - 2)) - clustDist(unitOrd(0)) / 2
            distHeight = scale * (nclust - 1) * (clustDist(unitOrd(j)) - clustDist(unitOrd(0)) / 2) / maxDist
            indexHeight = (j + 1) * scale
            Trace.Write("XYZ-alg: Adding height line " & distHeight & "+" & indexHeight & ")/2=" & (distHeight + indexHeight) / 2)
            t = b - (distHeight + indexHeight) / 2
            Trace.Write(", =" & t)
            t += poleVert
            Trace.WriteLine(", =" & t)
            Trace.Flush()

            'Add the horizontal and vertical lines of the dendogram cluster
            pole = chart.Shapes.AddLine(leftGraph + scale * cellIndex(unitOrd(j)), b - cellDist(unitOrd(j)), leftGraph + scale * cellIndex(unitOrd(j)), t)
            Format3D(pole)
            pole = chart.Shapes.AddLine(leftGraph + scale * cellIndex(k), t, leftGraph + scale * cellIndex(k), b - cellDist(k))
            Format3D(pole)
            pole = chart.Shapes.AddLine(leftGraph + scale * cellIndex(unitOrd(j)), t, leftGraph + scale * cellIndex(k), t)
            Format3D(pole)

            'Update index and distance values
            mid = (cellIndex(unitOrd(j)) + cellIndex(k)) / 2
            cellIndex(unitOrd(j)) = mid
            cellIndex(k) = mid
            cellDist(unitOrd(j)) = b - t
            cellDist(k) = b - t
        Next

        'Add the last vertical line
        pole = chart.Shapes.AddLine(leftGraph + scale * cellIndex(unitOrd(nclust - 1)), b - cellDist(unitOrd(nclust - 1)), leftGraph + scale * cellIndex(unitOrd(nclust - 1)), t - 10)
        Trace.WriteLine("        CLUDD 01300")
        Trace.Flush()
        Format3D(pole)


        Trace.WriteLine("        CLUDD 01400")
        Trace.Flush()

    End Sub
End Class
