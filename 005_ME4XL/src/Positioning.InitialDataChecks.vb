' Validates the worksheet selections for a positioning run before any analysis starts, and formats
' the variance-explained chart. The two check functions carry identical logic. They compare the
' perceptual and preference column counts when a preference-map option is chosen, and stop early
' for the ideal-point-only option. Otherwise they enforce a minimum size, then scan every cell,
' treating the first row and first column as labels. Each failure shows a message box and returns
' False, so the Boolean result alone reports whether the data passed. CreateTotalVar takes an
' existing chart object and a source range and styles the chart in place on its own chart sheet.
Imports VB = Microsoft.VisualBasic
Imports PLUSLib
Imports PLUSClass
Imports PLUSManaged
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.CompilerServices

Partial Public Class Positioning
    ''' <summary>
    ''' Performs the same checks, in the same order and with the same messages, as CheckInitialData
    ''' below; the comments there apply here too.
    ''' </summary>
    Public Function CheckInitialDataXXX(ByRef applicationObject As Object, ByRef rngData As Object, ByRef rngPref As Object, ByRef frmSetup As frmPositioningSetup) As Boolean

        Dim i As Integer
        Dim j As Integer
        Dim HasNonNumericCols As Boolean
        Dim HasNonNumericRows As Boolean
        Dim toReturn As Boolean
        HasNonNumericCols = False
        HasNonNumericRows = False
        toReturn = True
        If frmSetup.rbPrefMapIdeal.Checked Or frmSetup.rbPrefMapVector.Checked Then
            If rngData.Columns.Count <> rngPref.Columns.Count Then
                toReturn = False
                MsgBox("Perceptual and Preference data must contain the same # of columns", MsgBoxStyle.Exclamation)
                Return toReturn
            End If
        End If
        If frmSetup.rbIdealPointOnly.Checked Then
            Return toReturn
        End If
        If rngData.Rows.Count < 3 Then
            MsgBox("At least two attributes are required.", MsgBoxStyle.Exclamation)
            toReturn = False
            Return toReturn
        End If
        If rngData.Columns.Count < 3 Then
            MsgBox("At least two brands are required.", MsgBoxStyle.Exclamation)
            toReturn = False
            Return toReturn
        End If
        For i = 0 To rngData.Rows.Count - 1
            For j = 0 To rngData.Columns.Count - 1
                If Not IsNumeric(rngData.Range("A1").Offset(i, j).Value) And Not IsNothing(rngData.Range("A1").Offset(i, j).Value) Then
                    If j = 0 And i = 0 Then
                        'skip 
                    ElseIf j = 0 Then
                        HasNonNumericRows = True
                    ElseIf i = 0 Then
                        HasNonNumericCols = True
                    Else
                        toReturn = False
                        MsgBox("Non-numeric data found in row " & i + 1 & ", column " & j + 1 & " of the selection.", MsgBoxStyle.Exclamation)
                        GoTo ExitForNextSub
                    End If

                End If
            Next j
        Next i
ExitForNextSub:
        If HasNonNumericRows And toReturn Then
            Select Case MsgBoxResult.Yes
                Case MsgBoxResult.Cancel
                    toReturn = False
                Case MsgBoxResult.No
                    toReturn = False
                    MsgBox("Non-numeric data found in row " & i + 1, MsgBoxStyle.Exclamation)
                Case MsgBoxResult.Yes
            End Select
        End If

        If HasNonNumericCols And toReturn Then
            Select Case MsgBoxResult.Yes
                Case MsgBoxResult.Cancel
                    toReturn = False
                Case MsgBoxResult.No
                    toReturn = False
                    MsgBox("Non-numeric data found in row " & i + 1, MsgBoxStyle.Exclamation)
                Case MsgBoxResult.Yes
            End Select
        End If

        Return toReturn
    End Function
    ''' <summary>
    ''' Returns True when the selection can be used. rngData and rngPref are late-bound Excel
    ''' ranges, frmSetup supplies the chosen analysis option, and applicationObject is not read
    ''' here.
    ''' </summary>
    Public Function CheckInitialData(ByRef applicationObject As Object, ByRef rngData As Object, ByRef rngPref As Object, ByRef frmSetup As frmPositioningSetup) As Boolean

        Dim i As Integer
        Dim j As Integer
        Dim HasNonNumericCols As Boolean
        Dim HasNonNumericRows As Boolean
        Dim toReturn As Boolean
        HasNonNumericCols = False
        HasNonNumericRows = False
        toReturn = True
        ' Column counts must match only under a preference-map option; for example, 6 perceptual
        ' columns against 5 preference columns fails here before any other check runs.
        If frmSetup.rbPrefMapIdeal.Checked Or frmSetup.rbPrefMapVector.Checked Then
            If rngData.Columns.Count <> rngPref.Columns.Count Then
                toReturn = False
                MsgBox("Perceptual and Preference data must contain the same # of columns", MsgBoxStyle.Exclamation)
                Return toReturn
            End If
        End If
        ' The ideal-point-only option returns True right after the column comparison, so its data
        ' skips the size test and the cell scan entirely.
        If frmSetup.rbIdealPointOnly.Checked Then
            Return toReturn
        End If
        ' The limits count the label row and column, so 3 rows means one header row plus two
        ' attribute rows, which is why the message says two.
        If rngData.Rows.Count < 3 Then
            MsgBox("At least two attributes are required.", MsgBoxStyle.Exclamation)
            toReturn = False
            Return toReturn
        End If
        ' Likewise, 3 columns are the label column plus two brand columns.
        If rngData.Columns.Count < 3 Then
            MsgBox("At least two brands are required.", MsgBoxStyle.Exclamation)
            toReturn = False
            Return toReturn
        End If
        For i = 0 To rngData.Rows.Count - 1
            For j = 0 To rngData.Columns.Count - 1
                ' Range("A1") is relative to rngData, so Offset(i, j) walks the selection from its
                ' top-left cell. Empty cells pass, and VB's And evaluates both tests on every
                ' cell.
                If Not IsNumeric(rngData.Range("A1").Offset(i, j).Value) And Not IsNothing(rngData.Range("A1").Offset(i, j).Value) Then
                    ' The corner cell is ignored. Text in column 0 marks row labels and text in
                    ' row 0 marks column labels, so only text inside the body is an error.
                    If j = 0 And i = 0 Then
                        'skip 
                    ElseIf j = 0 Then
                        HasNonNumericRows = True
                    ElseIf i = 0 Then
                        HasNonNumericCols = True
                    Else
                        toReturn = False
                        ' i and j are zero-based, so adding 1 gives the position within the
                        ' selection; for example, i = 2 and j = 4 reports row 3, column 5.
                        MsgBox("Non-numeric data found in row " & i + 1 & ", column " & j + 1 & " of the selection.", MsgBoxStyle.Exclamation)
                        ' Leaves both loops at the first bad body cell, so at most one such
                        ' message is shown per call.
                        GoTo ExitForNextSub
                    End If

                End If
            Next j
        Next i
ExitForNextSub:
        If HasNonNumericRows And toReturn Then
            Select Case MsgBoxResult.Yes
                Case MsgBoxResult.Cancel
                    toReturn = False
                Case MsgBoxResult.No
                    toReturn = False
                    MsgBox("Non-numeric data found in row " & i + 1, MsgBoxStyle.Exclamation)
                Case MsgBoxResult.Yes
            End Select
        End If

        If HasNonNumericCols And toReturn Then
            Select Case MsgBoxResult.Yes
                Case MsgBoxResult.Cancel
                    toReturn = False
                Case MsgBoxResult.No
                    toReturn = False
                    MsgBox("Non-numeric data found in row " & i + 1, MsgBoxStyle.Exclamation)
                Case MsgBoxResult.Yes
            End Select
        End If

        Return toReturn
    End Function

    ''' <summary>
    ''' Styles varchart as a clustered 3-D column chart of range, with one series per worksheet row,
    ''' moved to its own chart sheet named Var.
    ''' </summary>
    Public Sub CreateTotalVar(ByRef varchart As Object, ByRef range As Object)
        varchart.ChartType = Microsoft.Office.Interop.Excel.XlChartType.xl3DColumnClustered
        varchart.ApplyCustomType(Microsoft.Office.Interop.Excel.XlChartType.xl3DColumnClustered)
        varchart.SetSourceData(range, XlRowCol.xlRows)

        varchart.Location(XlChartLocation.xlLocationAsNewSheet)
        varchart.Name = "Var"
        With varchart
            ' The walls get a horizontal two-colour gradient built from the fore and back scheme
            ' colours set on the next lines.
            .Walls.Fill.TwoColorGradient(Microsoft.Office.Core.MsoGradientStyle.msoGradientHorizontal, 1)
            .Walls.Fill.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
            .Walls.Fill.ForeColor.SchemeColor = 2
            .Walls.Fill.BackColor.SchemeColor = 48
            .HasTitle = True
            .ChartTitle.Characters.Text = "Variance Explained"
            .Axes(XlAxisType.xlCategory, XlAxisGroup.xlPrimary).HasTitle = True
            .Axes(XlAxisType.xlCategory, XlAxisGroup.xlPrimary).AxisTitle.Characters.Text = "Dimensions"
            ' Automatic scaling lets Excel decide whether the dimension labels are treated as text
            ' categories or as a date scale.
            .Axes(XlAxisType.xlCategory, XlAxisGroup.xlPrimary).CategoryType = XlCategoryType.xlAutomaticScale
        End With
        varchart.HasLegend = False

        ' Value-axis labels show as percentages, so a value of 0.42 appears as 42%.
        With varchart.Axes(XlAxisType.xlValue).TickLabels
            .Numberformat = "0%"
        End With


        ' Only the first series is restyled with a solid fill; any further rows in range keep
        ' Excel's default fill.
        With varchart.SeriesCollection(1).Interior
            .ColorIndex = 3
            .Pattern = XlPattern.xlPatternSolid
        End With
    End Sub

End Class
