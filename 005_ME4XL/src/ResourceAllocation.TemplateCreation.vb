' Builds a new Excel workbook for a resource allocation scenario, and keeps default settings as
' label and value pairs on a hidden worksheet. CreateTemplate shows the main dialog and then
' either the interactive wizard or the simple form. It copies the chosen segment count,
' calibration types and per-segment figures into class fields, then calls StartCreation.
' StartCreation creates the workbook with one visible sheet named "Scenario" and the hidden sheet,
' fills both, and keeps Excel screen updating off until it ends. The default-setting functions
' look up the hidden sheet by HiddenSheetName; the setters create it when it is missing.
Option Strict Off
Option Explicit On

Imports System.Math
Imports MSxl = Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices.Marshal

Partial Public Class ResourceAllocation
    ''' <summary>
    ''' Excel application object assigned by CreateTemplate; StartCreation depends on it, so
    ''' CreateTemplate must run first.
    ''' </summary>
    Dim xlApp As Object
    ''' <summary>
    ''' Workbook created by StartCreation, replaced on every run.
    ''' </summary>
    Dim _wbTmpl As Object

#Region "private properties - template"
    ''' <summary>
    ''' Scenario sheet and hidden sheet of the workbook being built, both set in StartCreation
    ''' before any formatting or table writing.
    ''' </summary>
    Private _wksRATmpl As Object
    Private _wksRAHidden As Object

    Private frmSimpleTmpl As frmReAllocSimpleTemplate
    Private frmIATmpl As frmReAllocInteractiveTemplateOptions
    ''' <summary>
    ''' Segment count taken from whichever dialog was used; the interactive path sizes the five
    ''' arrays below to it.
    ''' </summary>
    Private _iSegments As Integer

    ''' <summary>
    ''' _sSegmentList and the four Double arrays share index i for segment i and are filled only on
    ''' the interactive path; the simple path leaves them as they were.
    ''' </summary>
    Private _sSegmentList() As String
    ''' <summary>
    ''' Unit texts come only from the interactive wizard.
    ''' </summary>
    Private _sEffortUnit As String
    Private _sOutcomeUnit As String
    Private _arCurrentEfforts() As Double
    Private _arCurrentOutcomes() As Double
    Private _arCostPerEfforts() As Double
    Private _arMarginPerOutcome() As Double
#End Region

#Region "creating a template"

    ''' <summary>
    ''' Finds the label anywhere on the hidden sheet and returns the value in the cell to its right,
    ''' so a label stored at B10 by SetDefaultFunctionalForm yields C10. Returns "None" when the
    ''' sheet or the label is missing.
    ''' </summary>
    Public Function GetDefaultFunctionalForm(ByRef wb As Object) As String
        Dim targetWS As Object       'if target wks not found, then return null
        Dim Target_Cell As String = String.Empty

        Dim _firstRowCellFirstColumn As Object
        Try
            targetWS = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As Exception
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
            targetWS = Nothing
        End Try

        'if target wks not found, then return null
        If IsNothing(targetWS) Then Return "None"

        'if found, then look for the label in it...the cell to its right holds the value
        Try
            ' Find takes the first match; when it finds nothing, calling Offset on Nothing throws
            ' and the Catch below supplies "None".
            _firstRowCellFirstColumn = targetWS.Cells.Find(What:=DefaultFunctionalForm).Offset(0, 1)
            Target_Cell = _firstRowCellFirstColumn.Value
        Catch ex2 As Exception
            Trace.WriteLine("    Default TargetCell not found in hidden worksheet " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
            Target_Cell = "None" 'required to let application know to look for value
        End Try

        Return Target_Cell

    End Function

    ''' <summary>
    ''' Stores the default functional form on the hidden sheet, creating that sheet first when
    ''' needed; both paths return an empty string.
    ''' </summary>
    Public Function SetDefaultFunctionalForm(ByRef wb As Object, ByVal formvalue As String) As String

        Dim targetWS As Object       'if target wks not found, then return null
        Dim Target_Cell As String = ""

        ' Worksheets(name) throws for a missing sheet, so the Catch adds a sheet, hides it and
        ' gives it HiddenSheetName, which lets later lookups succeed.
        Try
            targetWS = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As Exception
            'then create the hidden worksheet
            targetWS = wb.Worksheets.Add()
            targetWS.Visible = MSxl.XlSheetVisibility.xlSheetHidden
            targetWS.Name = HiddenSheetName

            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try

        If IsNothing(targetWS) Then Return ""

        'post the label to cell B10 and the functional form to cell C10
        targetWS.Cells(10, 2).Value = DefaultFunctionalForm
        ' Overwrites any earlier value; the label is also rewritten so GetDefaultFunctionalForm
        ' can still find it.
        targetWS.Cells(10, 3).Value = formvalue

        Return Target_Cell
    End Function


    ''' <summary>
    ''' Stores a 0/1 flag beside the shadow-analysis label in B16, finding or creating the hidden
    ''' sheet as SetDefaultFunctionalForm does; for example consID 3 writes 1, while 0 or -1 writes
    ''' 0.
    ''' </summary>
    Public Function SetDefaultConstraint(ByRef wb As Object, ByVal consID As Integer, ByVal constVal As Double, _
                           ByVal consType As ConsType) As String

        Dim targetWS As Object       'if target wks not found, then return null
        Dim Target_Cell As String = String.Empty

        Try
            targetWS = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As Exception
            'then create the hidden worksheet
            targetWS = wb.Worksheets.Add()
            targetWS.Visible = MSxl.XlSheetVisibility.xlSheetHidden
            targetWS.Name = HiddenSheetName

            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try

        If IsNothing(targetWS) Then Return ""

        targetWS.Cells(16, 2).Value = DefaultAnalysisShadow
        If consID > 0 Then
            targetWS.Cells(16, 3).Value = 1
        Else
            targetWS.Cells(16, 3).Value = 0
        End If

        Return Target_Cell
    End Function


    ''' <summary>
    ''' Entry point for template creation: a dialog result other than OK, in any of the dialogs,
    ''' ends the method without building anything.
    ''' </summary>
    Public Sub CreateTemplate(ByRef applicationObject As Object)
        Try
            Trace.WriteLine("    CreateTemplate:  Entered " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()

            xlApp = applicationObject
            Dim tmpl As New frmReAllocTemplateMain
            Dim oRes As DialogResult = tmpl.ShowDialog()

            If oRes = System.Windows.Forms.DialogResult.Cancel Then Exit Sub

            If oRes = System.Windows.Forms.DialogResult.OK Then
                If tmpl.bInteractiveAssistant Then
                    Trace.WriteLine("    Show interactive assistant wizard " & Now.ToString("H:mm:ss:ffff"))
                    Trace.Flush()

                    Dim iRow As Integer
                    ' The current job records which kind of template is being built.
                    _CurrentJob = enReAllocation.InteractiveTemplate
                    frmIATmpl = New frmReAllocInteractiveTemplateOptions
                    Dim oResult As DialogResult = frmIATmpl.ShowDialog()

                    If oResult <> System.Windows.Forms.DialogResult.OK Then Exit Sub

                    _iSegments = frmIATmpl.SelectSegments.SegmentList.Count
                    _Effort = CType(frmIATmpl.SelectOptions.Effort, enCalibration)
                    _Outcome = CType(frmIATmpl.SelectOptions.Outcome, enCalibration)
                    _sEffortUnit = frmIATmpl.SelectOptions.EffortUnit
                    _sOutcomeUnit = frmIATmpl.SelectOptions.OutcomeUnit

                    ' ReDim to _iSegments - 1 gives exactly one slot per segment; with zero
                    ' segments the arrays become empty and the loop does not run.
                    ReDim _sSegmentList(_iSegments - 1)
                    ReDim _arCurrentEfforts(_iSegments - 1)
                    ReDim _arCurrentOutcomes(_iSegments - 1)
                    ReDim _arCostPerEfforts(_iSegments - 1)
                    ReDim _arMarginPerOutcome(_iSegments - 1)
                    ' Every array is filled with the same index as the segment list, keeping each
                    ' row aligned with its segment.
                    For iRow = 0 To frmIATmpl.SelectSegments.SegmentList.Count - 1
                        _sSegmentList(iRow) = frmIATmpl.SelectSegments.SegmentList.Item(iRow).ToString
                        _arCurrentEfforts(iRow) = frmIATmpl.SelectCostsMargins.CurrentEffort(iRow)
                        _arCurrentOutcomes(iRow) = frmIATmpl.SelectCostsMargins.CurrentOutcome(iRow)
                        _arCostPerEfforts(iRow) = frmIATmpl.SelectCostsMargins.CostPerEffort(iRow)
                        _arMarginPerOutcome(iRow) = frmIATmpl.SelectCostsMargins.MarginPerOutcome(iRow)
                    Next

                    StartCreation()
                    ' Return keeps the simple-form branch below from running after the interactive
                    ' template is built.
                    Return
                End If
                Trace.WriteLine("    Show simple template creation form " & Now.ToString("H:mm:ss:ffff"))
                Trace.Flush()
                _CurrentJob = enReAllocation.SimpleTemplate
                frmSimpleTmpl = New frmReAllocSimpleTemplate
                Dim oResult2 As DialogResult = frmSimpleTmpl.ShowDialog()

                If oResult2 <> System.Windows.Forms.DialogResult.OK Then Exit Sub

                ' The simple form supplies only the count and calibration types; the segment
                ' arrays and unit texts are not touched here.
                _iSegments = frmSimpleTmpl.Segments
                _Effort = CType(frmSimpleTmpl.Effort, enCalibration)
                _Outcome = CType(frmSimpleTmpl.Outcome, enCalibration)

                StartCreation()
            End If
        Catch ex As Exception
            ' Any exception from the dialogs or StartCreation ends up here; it is traced and shown
            ' to the user, not rethrown.
            Trace.WriteLine("    Exception in CLVAnalysis::CreateTemplate:")
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
            MessageBox.Show(ex.Message, "Create Template", MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the template workbook; each step needs the sheets set up by the steps before it.
    ''' </summary>
    Private Sub StartCreation()
        Dim iSheet As Integer

        Trace.WriteLine("    About to add workbook " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        ' Turned off while sheets and tables are written, and turned back on when creation ends.
        xlApp.ScreenUpdating = False
        ' The Finally turns screen updating back on even when a step throws, so Excel is not left
        ' without redraws.
        Try

        ' A failed Workbooks.Add is traced and rethrown to CreateTemplate's handler.
        Try
            _wbTmpl = xlApp.Workbooks.Add()
        Catch ex As Exception
            Trace.WriteLine("    Failed adding workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
            Throw
        End Try
        Trace.WriteLine("    Added workbook " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        ' Deletes from the last sheet down to the second, so each deletion leaves the remaining
        ' indices valid; with three sheets it deletes 3, then 2, keeping sheet 1, since Excel will
        ' not delete a workbook's only sheet.
        For iSheet = _wbTmpl.Worksheets.Count To 2 Step -1
            _wbTmpl.Worksheets.Item(iSheet).Delete()
        Next

        _wksRATmpl = _wbTmpl.Sheets.Item(1)
        Trace.WriteLine("    Found worksheet for Scenario " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        _wksRATmpl.Name = "Scenario"
        Trace.WriteLine("    Modified worksheet for template " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        ' Worksheets.Add without arguments inserts before the active sheet, so the hidden sheet
        ' lands ahead of Scenario; it is named and hidden before anything is written to it.
        _wksRAHidden = _wbTmpl.Worksheets.Add()
        Trace.WriteLine("    Found worksheet for hidden sheet " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        _wksRAHidden.Name = HiddenSheetName
        _wksRAHidden.Visible = MSxl.XlSheetVisibility.xlSheetHidden
        Trace.WriteLine("    Modified worksheet for hidden sheet " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        ' Narrows column A on both sheets.
        _wksRATmpl.Columns("A:A").ColumnWidth = 2
        _wksRAHidden.Columns("A:A").ColumnWidth = 2

        ' Formatting and table writing come after both sheet fields are set, because they write to
        ' those sheets.
        FormatTemplate()

        'write out all of the tables (effort and outcome levels) used to calibrate
        'the original and fitted lines
        CreateCalibrationSheet(RAPref)

        'write out all of the tables (ranges, defaults, poorly formatted areas, etc.)
        'for the current template type
        WriteCellRanges(_wksRAHidden, RAPref)
        ' Moving Scenario before the current first sheet puts it first in the tab order, ahead of
        ' sheets added before it.
        _wksRATmpl.Move(_wbTmpl.Sheets.Item(1))
        Finally
            ' Runs after success or failure, undoing the ScreenUpdating = False set at the start.
            xlApp.ScreenUpdating = True
        End Try

    End Sub

#End Region

End Class
