' Points an Excel chart's series at cells on the 'Positioning Chart Data' sheet by assigning
' R1C1-style reference formulas. AddBrandSeries_MDPREM gives each of ns brand rows a single-point
' marker series, reusing series already on the chart after an offset or creating new ones.
' AddBatchPref_BOTH reuses the chart's first series for a preference series spanning a block of
' rows past the brand rows, or deletes that series when there are no rows. In both methods
' thisIter picks which pair of sheet columns supplies the X and Y values.
Option Explicit On

Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel

Partial Public Class Positioning


#Region "Chart data population"

    ''' <summary>
    ''' Series i+prefoff is bound to sheet row i, so prefoff skips series the caller has already
    ''' used; with prefoff=1 and ns=3, rows 1–3 go to series 2–4.
    ''' </summary>
    Public Sub AddBrandSeries_MDPREM(ByRef varchart As Object, _
                                  ByVal thisIter As Integer, _
                                  ByVal ns As Integer, _
                                  ByVal prefoff As Integer)

        Dim i As Integer
        Dim thingy As Object, gotcha As Boolean

        Dim charter As Object

        For i = 1 To ns

            Trace.WriteLine("    Adding series " & i)
            Trace.Flush()

            ' Any error from indexing the collection counts as "series missing", so a new series
            ' is appended instead.
            Try
                'it already exists. use it
                charter = varchart.SeriesCollection(i + prefoff)

            Catch exc As Exception
                'it does not currently exist. create a series
                charter = varchart.SeriesCollection.NewSeries

            End Try

            Trace.WriteLine("       Naming series")
            Trace.Flush()

            ' gotcha stays True only if the R1C1 name assignment below throws; the A1 form is then
            ' tried, e.g. i=3 gives "R3C1" first, then "A3". A failure of both is ignored and the
            ' name is left as it was.
            gotcha = True

            'define series name
            Try

                charter.Name = "='Positioning Chart Data'!R" & i & "C1"

                gotcha = False

            Catch exc1a As Exception

            End Try

            Try
                If gotcha Then

                    charter.Name = "='Positioning Chart Data'!A" & i

                End If
            Catch exc1b As Exception

            End Try

            'make series values
            Trace.WriteLine("       Setting Values")
            Trace.Flush()

            ' 1 plots column 2 against 3, 2 plots 2 against 4, 3 plots 3 against 4. Any other
            ' value assigns no X or Y values.
            Select Case thisIter
                Case 1
                    'draw icp labels series
                    charter.XValues = "='Positioning Chart Data'!R" & i & "C2"

                    charter.Values = "='Positioning Chart Data'!R" & i & "C3"

                Case 2
                    'draw icp solo series
                    charter.XValues = "='Positioning Chart Data'!R" & i & "C2"

                    charter.Values = "='Positioning Chart Data'!R" & i & "C4"

                Case 3
                    'draw icp solo series
                    charter.XValues = "='Positioning Chart Data'!R" & i & "C3"

                    charter.Values = "='Positioning Chart Data'!R" & i & "C4"

            End Select

            'apply data labels
            Trace.WriteLine("       Applying labels")
            Trace.Flush()

            ' Labels show the series name (the column 1 cell) with a space separator, so each
            ' point is tagged with its brand.
            charter.ApplyDataLabels(Excel.XlDataLabelsType.xlDataLabelsShowLabel, False, True, False, True, False, False, False, False, " ")

            Trace.WriteLine("       Formatting point label")
            Trace.Flush()

            ' Each series spans one cell, so point 1 is its only point.
            thingy = charter.Points(1)
            thingy.DataLabel.Font.Bold = True

            Trace.WriteLine("       Formatting series")
            Trace.Flush()

            ' Removing the line leaves only markers, since each series is a lone point.
            With charter.Border
                .Weight = Excel.XlBorderWeight.xlThin
                .LineStyle = Excel.Constants.xlNone
            End With

            'format the series
            With charter
                .MarkerBackgroundColorIndex = 3
                .MarkerForegroundColorIndex = 1
                .MarkerStyle = XlMarkerStyle.xlMarkerStyleCircle
                .Smooth = False
                .MarkerSize = 8
                .Shadow = False
            End With

        Next

    End Sub

    ''' <summary>
    ''' Unlike the brand method this never creates a series: when nrw is at least 1 the chart must
    ''' already hold a first series, or the uncaught indexing error escapes.
    ''' </summary>
    Public Sub AddBatchPref_BOTH(ByRef varchart As Object, _
                                 ByRef applicationObject As Object, _
                                 ByVal thisIter As Integer, _
                                 ByVal ns As Integer, _
                                 ByVal np As Integer, _
                                 ByVal nrw As Integer)

        Dim rngt As Object
        Dim cct As Excel.Series
        Dim thingy As Object
        ' No preference rows means the first series is removed; a failure is only traced, and the
        ' method returns either way.
        If nrw < 1 Then
            Try
                cct = varchart.SeriesCollection(1)
                cct.Name = "Delete Me"
                cct.Delete()
            Catch exc2 As Exception
                Trace.WriteLine("    EXCEPTION:  unable to remove preference series")
                Trace.WriteLine(exc2.Message)
                Trace.Flush()
            End Try
            Exit Sub
        Else
            thingy = varchart.SeriesCollection(1)
        End If

        'name the series
        thingy.Name = "=""Preference"" "

        'this will tell the difference between with and without fifth order term
        rngt = applicationObject.ActiveWorkbook.Sheets("Positioning Chart Data").Cells(6, 6)

        ' The "pref-vector" layout uses columns 12–14 and 2*nrw+1 rows starting at row 2*np+ns+1.
        ' Example np=3, ns=5, nrw=2: start 1+(16-5)=12, end (11*2)-6=16, rows 12–16.
        If rngt.Value = "pref-vector" Then

            'draw icp labels series
            'change the bounding cells
            Select Case thisIter
                ' Same column pairing as the brand series, shifted to columns 12–14.
                Case 1
                    thingy.XValues = "='Positioning Chart Data'!R" & 1 + ((np + ns) * 2 - ns) & "C12:" & _
                                             "R" & ((np + ns + nrw + 1) * 2 - (ns + 1)) & "C12"

                    thingy.Values = "='Positioning Chart Data'!R" & 1 + ((np + ns) * 2 - ns) & "C13:" & _
                                             "R" & ((np + ns + nrw + 1) * 2 - (ns + 1)) & "C13"

                Case 2
                    thingy.XValues = "='Positioning Chart Data'!R" & 1 + ((np + ns) * 2 - ns) & "C12:" & _
                                             "R" & ((np + ns + nrw + 1) * 2 - (ns + 1)) & "C12"

                    thingy.Values = "='Positioning Chart Data'!R" & 1 + ((np + ns) * 2 - ns) & "C14:" & _
                                             "R" & ((np + ns + nrw + 1) * 2 - (ns + 1)) & "C14"

                Case 3
                    thingy.XValues = "='Positioning Chart Data'!R" & 1 + ((np + ns) * 2 - ns) & "C13:" & _
                                             "R" & ((np + ns + nrw + 1) * 2 - (ns + 1)) & "C13"

                    thingy.Values = "='Positioning Chart Data'!R" & 1 + ((np + ns) * 2 - ns) & "C14:" & _
                                             "R" & ((np + ns + nrw + 1) * 2 - (ns + 1)) & "C14"

            End Select

            ' Formatting errors are traced, not raised, so the series keeps its new ranges even if
            ' styling fails.
            Try
                ' Drawn as a hairline with no markers, making the vector a line rather than
                ' points.
                With thingy.Border
                    .ColorIndex = 7
                    .Weight = Excel.XlBorderWeight.xlHairline
                    .LineStyle = Excel.XlLineStyle.xlContinuous
                End With

                'format the series
                With thingy
                    .MarkerStyle = Excel.XlMarkerStyle.xlMarkerStyleNone
                    .Smooth = False
                    .Shadow = False
                End With
            Catch exc2 As Exception
                Trace.WriteLine("    EXCEPTION:  unable to format labels for series")
                Trace.Flush()
            End Try
        Else

            'draw icp labels series
            'change the bounding cells
            Select Case thisIter
                ' Without the vector layout the range is nrw rows from the same start row in
                ' columns 2–4. Example np=3, ns=5, nrw=2: rows 12–13.
                Case 1
                    thingy.XValues = "='Positioning Chart Data'!R" & (np + ns + 1) + np & "C2:" & _
                                             "R" & (np + ns + nrw) + np & "C2"

                    thingy.Values = "='Positioning Chart Data'!R" & (np + ns + 1) + np & "C3:" & _
                                             "R" & (np + ns + nrw) + np & "C3"

                Case 2
                    thingy.XValues = "='Positioning Chart Data'!R" & (np + ns + 1) + np & "C2:" & _
                                             "R" & (np + ns + nrw) + np & "C2"

                    thingy.Values = "='Positioning Chart Data'!R" & (np + ns + 1) + np & "C4:" & _
                                             "R" & (np + ns + nrw) + np & "C4"

                Case 3
                    thingy.XValues = "='Positioning Chart Data'!R" & (np + ns + 1) + np & "C3:" & _
                                             "R" & (np + ns + nrw) + np & "C3"

                    thingy.Values = "='Positioning Chart Data'!R" & (np + ns + 1) + np & "C4:" & _
                                             "R" & (np + ns + nrw) + np & "C4"

            End Select

            ' Here the rows are plotted as diamond markers with no connecting line.
            thingy.MarkerStyle = Excel.XlMarkerStyle.xlMarkerStyleDiamond
            thingy.MarkerSize = 6
            thingy.MarkerForegroundColorIndex = 11
            thingy.MarkerBackgroundColorIndex = 37

            thingy.Border.LineStyle = Excel.Constants.xlNone

        End If

    End Sub

#End Region


End Class
