' Builds a new Excel template workbook for a forecasting model by driving Excel through COM
' interop. CreateTemplate receives the running Excel application, shows a settings dialog, copies
' its answers into fields and into BASSPref, and calls StartCreation only when the dialog returns
' OK. StartCreation adds a workbook, trims it to one visible sheet, adds a hidden sheet, then
' calls FormatTemplate and WriteCellRanges. Both of those run only after xlApp, _wbTmpl and both
' sheet fields are set. Any exception from this path ends up traced and shown in a message box by
' CreateTemplate.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Excel.XlChartLocation
Imports Microsoft.Office.Interop.Excel.XlLegendPosition
Imports Microsoft.Office.Interop.Excel.XlLineStyle
Imports Microsoft.Office.Interop.Excel.XlMarkerStyle
Imports Microsoft.Office.Interop.Excel.XlRowCol
Imports Microsoft.Office.Interop.Excel.XlChartType
Imports System.Diagnostics
Imports System.Windows.Forms
Imports System.Math
Imports System.Collections
Imports System.ComponentModel
Imports System.Drawing

Partial Public Class BassAnalysis

    'Demo License
    Dim bDemo As Boolean
    ''' <summary>
    ''' Assigned only in CreateTemplate, so StartCreation must not run before CreateTemplate has set
    ''' it.
    ''' </summary>
    Dim xlApp As Microsoft.Office.Interop.Excel.Application
    Dim _wbTmpl As Object
    Dim _wksBASSTmpl As Object
    Dim _wksBASSHidden As Object
    Dim frmSimpleTmpl As frmBASSSimpleTemplate
    Dim _bBassModelAvailable As Boolean
    Dim _bPastPeriodsAvailable As Boolean
    Dim _dAdvertisingCoefficient As Double
    Dim _dPriceCoefficient As Double
    Dim _iForecastPeriods As Integer
    Dim _iForecastScenarios As Integer
    Dim _iPastPeriods As Integer
    Dim _iRow As Integer
    Dim _iCol As Integer
    Dim _rngTmpl As Object
    ''' <summary>
    ''' Changes to SimpleTemplate as soon as CreateTemplate runs, even if the dialog is then
    ''' cancelled.
    ''' </summary>
    Dim _CurrentJob As enBASS = enBASS.None
    Dim BASSPref As New BASSPreferences
    Dim SelBASSPref As New BASSPreferences

    Dim _rngBassParameters As Object
    Dim _rngForecast As Object
    Dim _rngBassPastData As Object
    Dim _rngPriceOrAdvertisingLevelsRange As Object
    Dim _wbDiagnostic As Object
    Dim _wksBASSDiagnostic As Object
    Dim _bDiagnosticWb As Boolean = True
    Dim _sAdoptionsPastDataRange As String
    Dim _sAdoptionsModelDataRange As String
    Dim _sCumulatedAdoptionsPastDataRange As String
    Dim _sCumulatedAdoptionsModelDataRange As String
    Dim _sPastPeriodsRange As String


    Dim _wbAnalysis As Object
    Dim _wksAnalysis As Object
    Dim ForecastScenarioArray(,) As Object

    Dim _bVaryParameters As Boolean
    Dim _dParameterP As Double
    Dim _dParameterQ As Double
    Dim _dMarketPortential As Double
    Dim _RngScenariosChartColHead As Excel.Range
    Dim _RngScenariosChartData As Excel.Range
    Dim _RngEachScenario() As String
    Dim _RngEachScenarioName() As String
    Dim _RngEachScenarioPeriods As String
    Dim _SensitivityChartRngs As New ArrayList
    Dim _PastDataRng(2) As String
    Dim _ScenarioRngs(,) As String
    Dim _consWeight As Double

    Public _pastData(,) As Double
    'Sensitivity Chart & Scenario Utils
    Private Function GetRangeFromAddress(ByVal wb As Object, ByVal sRngAddress As String) As Object

        Dim wks As Object
        Dim rng As Object
        ' Splits an address at its last "!", so "Data!B2:C5" gives worksheet "Data" and range
        ' "B2:C5". An address without "!" makes LastIndexOf return -1, and Substring(0, -1) then
        ' throws ArgumentOutOfRangeException.
        wks = wb.Worksheets(sRngAddress.Substring(0, sRngAddress.LastIndexOf("!")))
        rng = wks.Range(sRngAddress.Substring(sRngAddress.LastIndexOf("!") + 1, sRngAddress.Length - (sRngAddress.LastIndexOf("!") + 1)))
        Return rng
    End Function
    Private Sub SetCell(ByVal rng As Object, ByVal value As String, _
            Optional ByVal size As Integer = 10, _
            Optional ByVal bold As Boolean = False, _
            Optional ByVal italic As Boolean = False, _
            Optional ByVal colorIndex As Integer = 0, _
            Optional ByVal locked As Boolean = False, _
            Optional ByVal wrapText As Boolean = False, _
            Optional ByVal HorAlign As Excel.XlHAlign = XlHAlign.xlHAlignGeneral, _
            Optional ByVal VerAlign As Excel.XlHAlign = XlHAlign.xlHAlignCenter, _
            Optional ByVal NumFormat As String = "General")

        ' Every formatting property is written on each call, so any earlier formatting on the
        ' range is replaced by the defaults unless the caller passes values. Cells end up unlocked
        ' unless locked is True.
        With rng
            .Value = value
            .Font.Size = size
            .Font.Bold = bold
            .Font.Italic = italic
            .Font.ColorIndex = colorIndex
            .Locked = locked
            .WrapText = wrapText
            .HorizontalAlignment = HorAlign
            .VerticalAlignment = VerAlign
            .NumberFormat = NumFormat
        End With

    End Sub

    Public Sub CreateTemplate(ByRef applicationObject As Object)
        Try
            'Application is an Excel object
            Trace.WriteLine("    CreateTemplate:  Entered " _
                    & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
            ' Calls on xlApp are late-bound through the Object passed in, so a wrong object type
            ' fails only when it is first used.
            xlApp = applicationObject
            Trace.WriteLine("    Show simple template creation form " _
                    & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()


            _CurrentJob = enBASS.SimpleTemplate
            frmSimpleTmpl = New frmBASSSimpleTemplate
            If frmSimpleTmpl.ShowDialog = DialogResult.OK Then
                _bBassModelAvailable = frmSimpleTmpl.BassModelAvailable
                _bPastPeriodsAvailable = frmSimpleTmpl.PastPeriodsAvaliable
                _dAdvertisingCoefficient = frmSimpleTmpl.AdvertisingCoefficient
                _dPriceCoefficient = frmSimpleTmpl.PriceCoefficient
                _iForecastPeriods = frmSimpleTmpl.ForecastPeriods
                _iForecastScenarios = frmSimpleTmpl.ForecastScenarios
                _iPastPeriods = frmSimpleTmpl.PastPeriods

                ' The form's values are scaled down by 100 before use, so a value of 5 is stored
                ' as 0.05.
                _dAdvertisingCoefficient /= 100
                _dPriceCoefficient /= 100

                ' BASSPref stores these choices as 1 or 0 rather than as Booleans.
                If _bBassModelAvailable Then
                    BASSPref.GeneralizedBassModel = 1
                Else
                    BASSPref.GeneralizedBassModel = 0
                End If
                If _bPastPeriodsAvailable Then
                    BASSPref.PastData = 1
                Else
                    BASSPref.PastData = 0
                End If
                BASSPref.NumOfForecastingScenario = _iForecastScenarios
                BASSPref.NumOfPastPeriods = _iPastPeriods
                ' Runs only on OK. A cancel leaves the earlier coefficient and period fields
                ' unchanged and creates no workbook.
                StartCreation()
            End If
        Catch ex As Exception
            Trace.WriteLine("    Exception in BASSAnalysis::CreateTemplate:")
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
            MessageBox.Show(ex.Message, "Create Template", _
                System.Windows.Forms.MessageBoxButtons.OK, _
                        System.Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub StartCreation()
        'Add a new workbook
        Dim iWksCounter As Integer
        Trace.WriteLine("    About to add workbook " _
        & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        ' ScreenUpdating is set back to True when this routine ends, even after an error.
        xlApp.ScreenUpdating = False
        Try
        Try
            _wbTmpl = xlApp.Workbooks.Add
        Catch ex As Exception
            Trace.WriteLine("    Failed adding workbook " _
            & Now.ToString("H:mm:ss:ffff"))
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
            ' Rethrows the original exception after tracing it. The outer Finally still restores
            ' ScreenUpdating before CreateTemplate's handler shows the message.
            Throw
        End Try
        Trace.WriteLine("    Added workbook " _
            & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        'And delete extra worksheets
        For iWksCounter = _wbTmpl.Worksheets.Count To 2 Step -1
            ' Counts down because each delete renumbers the sheets after it. Counting up would
            ' skip sheets or index past the shrinking Count. When the loop ends, only sheet 1
            ' remains.
            _wbTmpl.Worksheets.Item(iWksCounter).Delete()
        Next


        'Rename the main sheet
        _wksBASSTmpl = _wbTmpl.Sheets.Item(1)
        Trace.WriteLine("    Found worksheet for template " _
            & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        _wksBASSTmpl.Name = "BASS Template"
        Trace.WriteLine("    Modified worksheet for template " _
         & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        'Add the hidden sheet
        _wksBASSHidden = _wbTmpl.Worksheets.Add
        Trace.WriteLine("    Found worksheet for hidden sheet " _
            & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        _wksBASSHidden.Name = HiddenSheetName
        ' xlSheetHidden hides the sheet while still letting a user unhide it from Excel's own
        ' interface.
        _wksBASSHidden.Visible = Microsoft.Office.Interop.Excel.XlSheetVisibility.xlSheetHidden
        Trace.WriteLine("    Modified worksheet for hidden sheet " _
                & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        ' Column A is narrowed to width 2 on both sheets, so the content of each sheet starts one
        ' thin column in from the edge.
        _wksBASSTmpl.Columns("A:A").ColumnWidth = 2
        _wksBASSHidden.Columns("A:A").ColumnWidth = 2


        'Update the worksheet format
        FormatTemplate()
        WriteCellRanges(_wksBASSHidden, BASSPref)
        Finally
        xlApp.ScreenUpdating = True
        End Try
    End Sub


End Class
