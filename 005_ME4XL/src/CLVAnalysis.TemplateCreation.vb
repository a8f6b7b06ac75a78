' Builds a new Excel workbook for a CLV template after the user chooses between a simple form and
' an interactive assistant. CreateTemplate stores the Excel application and records the job kind
' and segment count in shared class fields. On the interactive path it also records the segment
' names, then calls StartCreation. StartCreation trims the new workbook to one sheet, adds a
' hidden sheet, then calls FormatTemplate and WriteCellRanges, which rely on _wksCLVTmpl and
' _wksCLVHidden already being set. AddChartProfitsAndCosts draws a line chart on its own chart
' sheet from _ChartRngCustBaseLifetimeValue.
#Region "Imports"

Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Imports Excel = Microsoft.Office.Interop.Excel

#End Region

Partial Public Class CLVAnalysis


#Region "Variables"


    ''' <summary>
    ''' Name of the sheet that StartCreation adds and hides, and which is then handed to
    ''' WriteCellRanges.
    ''' </summary>
    Private Const HiddenSheetName As String = "me_clv_hidden"


    ' Excel application


    ' Excel workbook that will hold new CLV output
    Private _wbTmpl As Object

    ' Sheets of the new CLV workbook
    Private _wksCLVTmpl As Object ' CLV analysis template sheet
    Private _wksCLVHidden As Object ' CLV analysis hidden sheet 

    Private frmSimpleTmpl As frmCLVSimpleTemplate
    Private frmIATmpl As frmCLVInteractiveTemplate


#End Region


#Region "Methods and Functions"


    ''' <summary>
    ''' Cancelling either dialog ends without creating a workbook; any exception, including one from
    ''' StartCreation, is traced and shown in a message box instead of reaching the caller.
    ''' </summary>
    Public Sub CreateTemplate(ByRef applicationObject As Object)
        Try
            Trace.WriteLine("    CreateTemplate:  Entered " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
            xlApp = applicationObject

            ' prompt for simple of interactive assistant 
            Dim tmplChooser As New frmCLVTemplateMain
            If tmplChooser.ShowDialog() = DialogResult.OK Then
                If tmplChooser.bInteractiveAssistant Then
                    Trace.WriteLine("    Show interactive assistant wizard " & Now.ToString("H:mm:ss:ffff"))
                    Trace.Flush()
                    _CurrentJob = enCLV.InteractiveTemplate
                    frmIATmpl = New frmCLVInteractiveTemplate
                    If frmIATmpl.ShowDialog() = DialogResult.OK Then
                        _iSegments = frmIATmpl.SegmentList.Count
                        ' Sized from the count so indexes run 0 to count-1, e.g. three segments
                        ' give slots 0, 1 and 2; an empty list gives ReDim to -1, a zero-length
                        ' array.
                        ReDim _sSegmentList(_iSegments - 1)
                        For i As Integer = 0 To frmIATmpl.SegmentList.Count - 1
                            _sSegmentList(i) = frmIATmpl.SegmentList.Item(i).ToString
                        Next i
                        Call StartCreation()
                    End If
                Else
                    Trace.WriteLine("    Show simple template creation form " & Now.ToString("H:mm:ss:ffff"))
                    Trace.Flush()
                    _CurrentJob = enCLV.SimpleTemplate
                    frmSimpleTmpl = New frmCLVSimpleTemplate

                    If frmSimpleTmpl.ShowDialog() = DialogResult.OK Then
                        ' This path takes only a segment count from the form; no segment names are
                        ' assigned here.
                        _iSegments = frmSimpleTmpl.Segments
                        Call StartCreation()
                    End If

                End If
            End If

        Catch ex As Exception
            Trace.WriteLine("    Exception in CLVAnalysis::CreateTemplate:")
            Trace.WriteLine(ex.ToString())
            Trace.Flush()
            MessageBox.Show(ex.Message, "Create Template", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Function AddChartProfitsAndCosts() As String

        ' row number
        Dim row As Integer


        ' sheet name
        Dim strSheetName As String

        Dim oChart As Object = xlApp.Charts.Add

        oChart.ChartType = XlChartType.xlLine

        ' With xlRows, each row of the source range becomes one series, so each row later gets its
        ' own legend entry.
        oChart.SetSourceData(_ChartRngCustBaseLifetimeValue, Excel.XlRowCol.xlRows)

        strSheetName = "Profits and Costs"
        ' Moves the chart to a new chart sheet with this name; the same string is returned to the
        ' caller.
        oChart.Location(Excel.XlChartLocation.xlLocationAsNewSheet, strSheetName)

        With oChart
            .HasTitle = True
            .ChartTitle.Characters.Text = "Profits and Costs"
            .Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).HasTitle = True
            .Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).AxisTitle.Characters.Text = "Period"
            .Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).HasTitle = False
        End With


        With oChart.PlotArea
            .Border.ColorIndex = 16
            .Border.Weight = Excel.XlBorderWeight.xlThin
            .Border.LineStyle = Excel.XlLineStyle.xlContinuous

            ' A horizontal two-colour gradient whose fore and back colours are then set from the
            ' scheme palette below.
            .Fill.TwoColorGradient(MsoGradientStyle.msoGradientHorizontal, 1)
            .Fill.Visible = True
            .Fill.ForeColor.SchemeColor = 2
            .Fill.BackColor.SchemeColor = 15
        End With

        oChart.ChartArea.Select()

        ' Legend entries are 1-based; only the first three get their own colours (5, 3 and 50),
        ' while later entries keep the default colour but still get the thick line, no markers and
        ' smoothing.
        For row = 1 To oChart.Legend.LegendEntries.Count
            With oChart.Legend.LegendEntries(row).LegendKey
                Select Case row
                    Case 1
                        .Border.ColorIndex = 5
                    Case 2
                        .Border.ColorIndex = 3
                    Case 3
                        .Border.ColorIndex = 50
                End Select

                ' Make the border for this point thicker 
                .Border.Weight = Excel.XlBorderWeight.xlThick

                ' make the border for the point solid
                .Border.LineStyle = Excel.XlLineStyle.xlContinuous

                ' remove the markers
                .MarkerBackgroundColorIndex = Excel.Constants.xlNone
                .MarkerForegroundColorIndex = Excel.Constants.xlNone
                .MarkerStyle = Excel.Constants.xlNone
                .Smooth = True
                .MarkerSize = 3

                ' remove the shadow
                .Shadow = False
            End With
        Next row

        Return strSheetName

    End Function

    Private Sub StartCreation()

        Trace.WriteLine("    About to add workbook " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        ' Screen updates are suspended while the sheets are built; the Finally block turns them
        ' back on even if any step below throws.
        xlApp.ScreenUpdating = False
        Try
        ' The inner handler only adds a trace line and rethrows, so a failed Workbooks.Add still
        ' reaches CreateTemplate's handler.
        Try
            _wbTmpl = xlApp.Workbooks.Add
        Catch ex As Exception
            Trace.WriteLine("    Failed adding workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
            Throw
        End Try
        Trace.WriteLine("    Added workbook " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        Dim wksIndex As Integer
        ' Deletes from the last sheet downward so remaining indexes do not shift; a new workbook
        ' with three sheets loses sheet 3, then sheet 2, keeping sheet 1.
        For wksIndex = _wbTmpl.Worksheets.Count To 2 Step -1
            _wbTmpl.Worksheets.Item(wksIndex).Delete()
        Next

        _wksCLVTmpl = _wbTmpl.Sheets.Item(1)

        Trace.WriteLine("    Found worksheet for template " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        ' Both the simple and the interactive template jobs fall to the else branch and get "CLV
        ' Template".
        If _CurrentJob = enCLV.Analysis Then
            _wksCLVTmpl.Name = "CLV Analysis"
        Else
            _wksCLVTmpl.Name = "CLV Template"
        End If
        Trace.WriteLine("    Modified worksheet for template " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        ' Added without a position, Excel inserts it before the active sheet, so later code
        ' reaches the template sheet through _wksCLVTmpl rather than by index.
        _wksCLVHidden = _wbTmpl.Worksheets.Add
        Trace.WriteLine("    Found worksheet for hidden sheet " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        _wksCLVHidden.Name = HiddenSheetName
        _wksCLVHidden.Visible = XlSheetVisibility.xlSheetHidden
        Trace.WriteLine("    Modified worksheet for hidden sheet " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        _wksCLVTmpl.Columns("A:A").ColumnWidth = 2
        _wksCLVHidden.Columns("A:A").ColumnWidth = 2

        ' Runs only after both sheet fields are assigned, since formatting and range writing work
        ' on those sheets.
        FormatTemplate()

        WriteCellRanges(_wksCLVHidden, CLVPref)



        Finally
            xlApp.ScreenUpdating = True
        End Try

    End Sub

#End Region

End Class
