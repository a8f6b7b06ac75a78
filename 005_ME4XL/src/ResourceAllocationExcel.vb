' Reads and writes per-workbook resource-allocation defaults that are stored as label/value pairs
' on a hidden worksheet named by HiddenSheetName. Each getter finds that sheet, uses Excel's Find
' to locate a label cell, and returns the cell one column to its right. If the sheet or the label
' is missing, the getter falls back to a fixed default. The two setters create the hidden sheet
' when it is absent, then write a label and a 1/0 flag into a fixed row, so a later getter's Find
' can locate the label and read the flag. All Excel access is late-bound through Object, so
' failures show up as exceptions that are caught locally and traced.
Imports System
Imports System.Data.OleDb
Imports System.Web
Imports System.Math
Imports Microsoft.VisualBasic
Imports System.Collections.Generic
Imports System.Windows.Forms.Application
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Imports WrksAndBteBase.Response.ResponseFunctions

''' <summary>
''' mapping to ME excel for ResourceAllocation
''' </summary>
''' <remarks></remarks>
Partial Public Class ResourceAllocation

    'Excel stuff
    Private _wksRACali As Object
    Private _CurrentJob As enReAllocation = enReAllocation.None
    ''' <summary>
    ''' Effort and outcome calibration both start as Relative.
    ''' </summary>
    Private _Effort As enCalibration = enCalibration.Relative
    Private _Outcome As enCalibration = enCalibration.Relative
    'The unnamed cell
    Private RAPref As RAPreferences = New RAPreferences
    'Hidden variables
    'Default named cells
    Private Const DefaultBaseScenario As String = "Base Scenario Cell Range"
    ''' <summary>
    ''' These label strings are both written to and searched for on the hidden sheet, and the value
    ''' sits in the cell to the right of each label. Renaming one stops existing workbooks from
    ''' yielding their stored value.
    ''' </summary>
    Private Const DefaultRecommendedScenario As String = "Recommended Scenario Cell Range"
    Private Const DefaultTargetCell As String = "Target Marginal Cell Range"
    Private Const DefaultCalibrationRange As String = "Calibration Range"
    Private Const DefaultCalibrationDiag As String = "Calibration Diagnostics?"     'boolean to put output sheet after run or not
    Private Const DefaultUseConstraints As String = "Constraints?"
    Private Const DefaultConstraintRange As String = "Start Constraints Here"   'range identifier makred sheet-scope range name

    'what are the units of this feature
    'What to put on the template for the summed ranges
    'place unnamed cells calculation
    'opt gets proposed current and pasts arrays here
    'row header address
    Private _sRowHeaderAddress(1) As String
    '========================sumitted analysis
    'in case you want to use these for tables later

#Region "Template"
    ''' <summary>
    ''' Returns the text stored beside the base-scenario label on the hidden sheet. It returns an
    ''' empty string when the sheet or the label cannot be found.
    ''' </summary>
    Public Function GetDefaultBaseScenario(ByRef wb As Object) As String
        Dim sDefault As String
        Dim rng, ws As Object
        ws = Nothing
        'First find out if this workbook has the hidden worksheet
        Try
            ' Indexing a sheet name that does not exist throws, so the catch leaves ws as Nothing
            ' and the method returns an empty string.
            ws = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As Exception
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try
        If IsNothing(ws) Then Return ""
        Try
            ' When the label is absent, Find returns Nothing and the Offset call throws, which the
            ' catch turns into an empty string. Find receives only the search text, so Excel's
            ' remembered match settings, such as whole-cell versus partial match, apply to the
            ' search.
            rng = ws.Cells.Find(DefaultBaseScenario).Offset(0, 1)
            ' An empty value cell gives Nothing here rather than a zero-length string. VB string
            ' comparisons with "" still treat it as equal.
            sDefault = rng.Value
        Catch ex As Exception
            Trace.WriteLine("    Default Base Scenario not found in hidden worksheet " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
            sDefault = ""
        End Try
        Return sDefault
    End Function

    ''' <summary>
    ''' Uses the same lookup and the same empty-string fallbacks as GetDefaultBaseScenario, for the
    ''' recommended-scenario label.
    ''' </summary>
    Public Function GetDefaultRecommendedScenario(ByRef wb As Object) As String
        Dim sDefault As String
        Dim rng, ws As Object
        ws = Nothing
        'First find out if this workbook has the hidden worksheet
        Try
            ws = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As Exception
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try
        If IsNothing(ws) Then Return ""
        Try
            rng = ws.Cells.Find(DefaultRecommendedScenario).Offset(0, 1)
            sDefault = rng.Value
        Catch ex As Exception
            Trace.WriteLine("    Default Recommended Scenario not found in hidden worksheet " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
            sDefault = ""
        End Try
        Return sDefault
    End Function


    ''' <summary>
    ''' Uses the same lookup and the same empty-string fallbacks as GetDefaultBaseScenario, for the
    ''' target-marginal label.
    ''' </summary>
    Public Function GetDefaultTargetCell(ByRef wb As Object) As String
        Dim sDefault As String
        Dim rng, ws As Object
        ws = Nothing
        'First find out if this workbook has the hidden worksheet
        Try
            ws = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As Exception
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try
        If IsNothing(ws) Then Return ""
        Try
            rng = ws.Cells.Find(DefaultTargetCell).Offset(0, 1)
            sDefault = rng.Value
        Catch ex As Exception
            Trace.WriteLine("    Default TargetCell not found in hidden worksheet " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
            sDefault = ""
        End Try
        Return sDefault
    End Function

    ''' <summary>
    ''' Uses the same lookup as the other string getters, with extra tracing around the Find call to
    ''' show where the search stalls or fails.
    ''' </summary>
    Public Function GetDefaultCalibration(ByRef wb As Object) As String
        Dim sDefault As String = String.Empty
        Dim rng, ws As Object
        ws = Nothing
        'First find out if this workbook has the hidden worksheet
        Try
            ws = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As Exception
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try
        If IsNothing(ws) Then
            Trace.WriteLine("      Returning empty string for default cell range" & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
            Return ""
        Else
            Trace.WriteLine("      worksheet named " & ws.Name)
            Trace.Flush()
        End If
        Try
            Trace.WriteLine("      Find started")
            Trace.Flush()
            rng = ws.Cells.Find(DefaultCalibrationRange).Offset(0, 1)
            Trace.WriteLine("      Find finished")
            Trace.Flush()
            sDefault = rng.Value
        Catch ex As Exception
            Trace.WriteLine("    Default Calibration range not found in hidden worksheet " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
            sDefault = ""
        End Try
        Trace.WriteLine("        Returning default calibration range")
        Trace.Flush()
        Return sDefault
    End Function


    ''' <summary>
    ''' Returns False when the sheet or label is missing, or when the value cannot be compared with
    ''' 0.
    ''' </summary>
    Public Function GetDefaultCalibrationDiag(ByRef wb As Object) As Boolean
        Dim ws, rng As Object
        ws = Nothing
        'First find out if this workbook has the hidden worksheet
        Try
            ws = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As Exception
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try
        If IsNothing(ws) Then Return False
        Try
            rng = ws.Cells.Find(DefaultCalibrationDiag).Offset(0, 1)
            ' The late-bound comparison treats an empty cell as 0, so the result is False. A cell
            ' holding 1 gives True, as does any other nonzero number. Text that cannot be
            ' converted to a number throws, and the catch returns False.
            If rng.Value = 0 Then
                GetDefaultCalibrationDiag = False
            Else
                GetDefaultCalibrationDiag = True
            End If
        Catch ex As Exception
            GetDefaultCalibrationDiag = False
        End Try
        ' The function name doubles as the result variable, so returning it returns whichever
        ' branch set it.
        Return GetDefaultCalibrationDiag
    End Function

    ''' <summary>
    ''' Always returns an empty string and reports nothing about success. The Boolean is stored as 1
    ''' or 0 so that GetDefaultCalibrationDiag can read it back by comparing with 0.
    ''' </summary>
    Public Function SetDefaultCalibrationDiag(ByRef wb As Object, ByVal flag As Boolean) As String
        Dim ws As Object
        Dim sDefault As String = String.Empty
        'First find out if this workbook has the hidden worksheet
        Try
            ws = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As Exception
            ' On the first write the hidden sheet is created and named here. An exception raised
            ' inside this catch is not handled and propagates to the caller.
            ws = wb.Worksheets.Add
            ws.Visible = XlSheetVisibility.xlSheetHidden
            ws.Name = HiddenSheetName
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try
        If IsNothing(ws) Then Return ""
        ' The row is fixed at 9, but the getter locates the label with Find and does not use the
        ' row. Moving the label keeps it readable as long as the value stays one column to its
        ' right.
        ws.Cells(9, 2).Value = DefaultCalibrationDiag
        If flag = True Then
            ws.Cells(9, 3).Value = 1
        Else
            ws.Cells(9, 3).Value = 0
        End If
        Return sDefault
    End Function

    ''' <summary>
    ''' Defaults to True, the opposite of the calibration-diagnostics getter. A workbook without the
    ''' hidden sheet, without this label, or with an unreadable value is treated as using
    ''' constraints.
    ''' </summary>
    Public Function GetDefaultUseConstraints(ByRef wb As Object) As Boolean
        Dim ws, rng As Object
        'First find out if this workbook has the hidden worksheet
        Try
            ws = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As Exception
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
            ws = Nothing
        End Try
        If IsNothing(ws) Then Return True
        Try
            rng = ws.Cells.Find(DefaultUseConstraints).Offset(0, 1)
            ' An empty cell compares equal to 0 and gives False. So an existing label with a blank
            ' value turns constraints off, whereas a missing label leaves them on.
            If rng.Value = 0 Then
                GetDefaultUseConstraints = False
            Else
                GetDefaultUseConstraints = True
            End If
        Catch ex As Exception
            GetDefaultUseConstraints = True
        End Try
        Return GetDefaultUseConstraints
    End Function

    ''' <summary>
    ''' Mirrors SetDefaultCalibrationDiag but writes to row 11, so the two flags occupy separate
    ''' cells and do not overwrite each other.
    ''' </summary>
    Public Function SetDefaultUseConstraints(ByRef wb As Object, ByVal flag As Boolean) As String
        Dim ws As Object
        Dim sDefault As String = String.Empty
        'First find out if this workbook has the hidden worksheet
        Try
            ws = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As Exception
            ws = wb.Worksheets.Add
            ws.Visible = XlSheetVisibility.xlSheetHidden
            ws.Name = HiddenSheetName
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try
        If IsNothing(ws) Then Return ""
        ' The label in column 2 and the flag in column 3 form the adjacent pair that
        ' GetDefaultUseConstraints reads through Find and a one-column offset.
        ws.Cells(11, 2).Value = DefaultUseConstraints
        If flag = True Then
            ws.Cells(11, 3).Value = 1
        Else
            ws.Cells(11, 3).Value = 0
        End If
        Return sDefault
    End Function

#End Region

End Class
