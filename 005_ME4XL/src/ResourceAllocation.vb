#Region "Imports"

Imports System
Imports System.Text.RegularExpressions
Imports System.Math
Imports PLUSWrapper = ME4XL.PLUSWrapper
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core.MsoTriState
Imports Conjoint.MCMCWrapper
Imports Conjoint.ModelDefinitionWizard
Imports Conjoint.MCMCResultsWrapper
Imports Conjoint.SimulatorCreatorWrapper
Imports Conjoint.MCMCPartWorthsWrapper
Imports Conjoint.ResultsTabCreationWrapper
Imports SubIterationbWrapper = ME4XL.SubIterationbWrapper
Imports Conjoint.Prohibitions
Imports ME4XL.ResourceAllocationSimulationPartWorths
Imports Utility
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Collections.CollectionBase

#End Region

Partial Public Class ResourceAllocation

#Region "Functions"

#Region "Analysis Group Options - Diagnostics"

    ''' <summary>
    ''' Every getter and setter finds the option sheet by this name, so the name must stay the
    ''' same for options saved in existing workbooks to be read back.
    ''' </summary>
    Private Const HiddenSheetName As String = "me_realloc_hidden"

    ''' <summary>
    ''' These labels are the lookup keys the getters search for, and the setters write them
    ''' beside each value. Changing one makes workbooks saved earlier fall back to the default
    ''' for that option.
    ''' </summary>
    Private Const DefaultFunctionalForm As String = "Functional Form"
    Private Const DefaultAnalysisDiag As String = "Analysis Diagnostics?"
    Private Const DefaultAnalysisChart As String = "Create Base vs. Recommended Chart?"
    Private Const DefaultAnalysisShadow As String = "Compute Opportunity Costs?"
    Private Const DefaultAnalysisSensitivity As String = "Run Sensitivity Analysis?"

    '================
    'Basic Analysis-Diagnostics
    Public Function GetDefaultAnalysisDiag(ByRef wb As Object) As Boolean
        Dim HiddenWkst As Object
        Dim CellFound As Object

        'Find the hidden worksheet.
        Try
            ' Indexing Worksheets by a name that does not exist throws, so the Try doubles as
            ' the existence test.
            HiddenWkst = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch excp As Exception
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
            HiddenWkst = Nothing
        End Try

        'Check to see if the worksheet does not exist.
        If IsNothing(HiddenWkst) Then
            ' The diagnostics default is False, unlike the chart and opportunity cost getters,
            ' which default to True.
            Return False
        End If

        'Get a reference to the value next to the option label.
        Try
            ' Find returns Nothing when the label is absent, so Offset throws and the catch
            ' supplies the default. The label is searched for anywhere on the sheet, not at
            ' the row the setter writes. Only the text is passed, so Excel's remembered search
            ' settings, such as partial matching, stay in effect.
            CellFound = HiddenWkst.Cells.Find(DefaultAnalysisDiag).Offset(0, 1)

            ' A blank value cell compares equal to 0 and reads as False, and any other number
            ' reads as True. Text that cannot be converted to a number throws and falls to the
            ' catch default.
            If CellFound.Value = 0 Then
                Return False
            Else
                Return True
            End If
        Catch excp As Exception
            Return False
        End Try

    End Function

    Public Function SetDefaultAnalysisDiag(ByRef wb As Object, ByVal flag As Boolean) As String
        Dim ErrorString As String = String.Empty
        Dim HiddenWkst As Object

        'Find the hidden worksheet.
        Try
            HiddenWkst = wb.Worksheets(HiddenSheetName) 'wb is original workbook

            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch excp As Exception

            ' This is only reached when the lookup threw. The new sheet is hidden and given
            ' HiddenSheetName so the next lookup by name finds it instead of adding another
            ' sheet.
            HiddenWkst = wb.Worksheets.Add
            HiddenWkst.Visible = Excel.XlSheetVisibility.xlSheetHidden

            HiddenWkst.Name = HiddenSheetName

            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()

        End Try

        'Check to see if the worksheet does not exist.
        If IsNothing(HiddenWkst) Then
            Return ""
        End If

        'Write the option label and its value.
        HiddenWkst.Cells(12, 2).Value = DefaultAnalysisDiag

        ' The value goes in column C, one cell right of the label in column B, which is where
        ' the getter's Offset(0, 1) reads it. Each option keeps its own row: 12 diagnostics,
        ' 13 chart, 14 opportunity costs, 15 sensitivity.
        If flag Then
            HiddenWkst.Cells(12, 3).Value = 1
        Else
            HiddenWkst.Cells(12, 3).Value = 0
        End If

        ' ErrorString is never set, so this returns an empty string while the other setters
        ' return Nothing. VB's = treats Nothing and "" as equal, so a caller testing against
        ' "" sees both as no error.
        Return ErrorString
    End Function

    '================
    'Basic Analysis-Base vs. Recommended Chart
    Public Function GetDefaultAnalysisChart(ByRef wb As Object) As Boolean

        Dim HiddenWkst As Object
        Dim CellFound As Object

        'Find the hidden worksheet.
        Try
            HiddenWkst = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch excp As Exception
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
            HiddenWkst = Nothing
        End Try

        'Check to see if the worksheet does not exist.
        If IsNothing(HiddenWkst) Then
            'If hidden worksheet does not exist then chart is spawned by default
            Return True
        End If

        'Get a reference to the value next to the option label.
        Try
            CellFound = HiddenWkst.Cells.Find(DefaultAnalysisChart).Offset(0, 1)

            If CellFound.Value = 0 Then
                Return False
            Else
                Return True
            End If
        Catch excp As Exception
            ' A missing sheet, a missing label and an unreadable value all give the same
            ' default. That default is True for the chart and opportunity costs, and False for
            ' diagnostics, sensitivity analysis and the functional form check.
            Return True
        End Try

    End Function

    Public Function SetDefaultAnalysisChart(ByRef wb As Object, ByVal flag As Boolean) As String
        Dim ErrorString As String = Nothing
        Dim HiddenWkst As Object

        'Find the hidden worksheet.
        Try
            HiddenWkst = wb.Worksheets(HiddenSheetName) 'wb is original workbook

            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch excp As Exception

            HiddenWkst = wb.Worksheets.Add
            HiddenWkst.Visible = Excel.XlSheetVisibility.xlSheetHidden

            HiddenWkst.Name = HiddenSheetName

            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()

        End Try

        'Check to see if the worksheet does not exist.
        If IsNothing(HiddenWkst) Then
            Return ""
        End If

        'Write the option label and its value.
        HiddenWkst.Cells(13, 2).Value = DefaultAnalysisChart

        If flag Then
            HiddenWkst.Cells(13, 3).Value = 1
        Else
            HiddenWkst.Cells(13, 3).Value = 0
        End If

        Return ErrorString
    End Function
    '================
    'Basic Analysis-Opportunity Costs
    Public Function GetDefaultAnalysisShadow(ByRef wb As Object) As Boolean

        Dim HiddenWkst As Object
        Dim CellFound As Object

        'Find the hidden worksheet.
        Try
            HiddenWkst = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch excp As Exception
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
            HiddenWkst = Nothing
        End Try

        'Check to see if the worksheet does not exist.
        If IsNothing(HiddenWkst) Then
            Return True
        End If

        'Get a reference to the value next to the option label.
        Try

            CellFound = HiddenWkst.Cells.Find(DefaultAnalysisShadow).Offset(0, 1)

            If CellFound.Value = 0 Then
                Return False
            Else
                Return True
            End If
        Catch excp As Exception
            Return True
        End Try

    End Function

    Public Function SetDefaultAnalysisShadow(ByRef wb As Object, ByVal flag As Boolean) As String
        Dim ErrorString As String = Nothing
        Dim HiddenWkst As Object

        'Find the hidden worksheet.
        Try
            HiddenWkst = wb.Worksheets(HiddenSheetName) 'wb is original workbook

            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch excp As Exception

            HiddenWkst = wb.Worksheets.Add
            HiddenWkst.Visible = Excel.XlSheetVisibility.xlSheetHidden

            HiddenWkst.Name = HiddenSheetName

            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()

        End Try

        'Check to see if the worksheet does not exist.
        If IsNothing(HiddenWkst) Then
            Return ""
        End If

        'Write the option label and its value.
        HiddenWkst.Cells(14, 2).Value = DefaultAnalysisShadow

        If flag Then
            HiddenWkst.Cells(14, 3).Value = 1
        Else
            HiddenWkst.Cells(14, 3).Value = 0
        End If

        Return ErrorString
    End Function
    '================
    'Basic Analysis-Sensitivity Analysis
    Public Function GetDefaultAnalysisSensitivity(ByRef wb As Object) As Boolean

        Dim HiddenWkst As Object

        Dim CellFound As Object

        'Find the hidden worksheet.
        Try
            HiddenWkst = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch excp As Exception
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
            HiddenWkst = Nothing
        End Try

        'Check to see if the worksheet does not exist.
        If IsNothing(HiddenWkst) Then
            'If hidden worksheet does not exist then sensivity analysis is not spawned by default
            Return False
        End If

        'Get a reference to the value next to the option label.
        Try
            CellFound = HiddenWkst.Cells.Find(DefaultAnalysisSensitivity).Offset(0, 1)

            If CellFound.Value = 0 Then
                Return False
            Else
                Return True
            End If
        Catch excp As Exception
            Return False
        End Try

    End Function

    Public Function SetDefaultAnalysisSensitivity(ByRef wb As Object, ByVal flag As Boolean) As String
        Dim ErrorString As String = Nothing
        Dim HiddenWkst As Object

        'Find the hidden worksheet.
        Try
            HiddenWkst = wb.Worksheets(HiddenSheetName) 'wb is original workbook

            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch excp As Exception

            HiddenWkst = wb.Worksheets.Add
            HiddenWkst.Visible = Excel.XlSheetVisibility.xlSheetHidden

            HiddenWkst.Name = HiddenSheetName

            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()

        End Try

        'Check to see if the worksheet does not exist.
        If IsNothing(HiddenWkst) Then
            Return ""
        End If

        'Write the option label and its value.
        HiddenWkst.Cells(15, 2).Value = DefaultAnalysisSensitivity

        If flag Then
            HiddenWkst.Cells(15, 3).Value = 1
        Else
            HiddenWkst.Cells(15, 3).Value = 0
        End If

        Return ErrorString
    End Function

    '================
    'Functional Form

    Public Function GetDefaultFunctionalFormCheck(ByRef wb As Object) As Boolean

        Dim HiddenWkst As Object
        Dim CellFound As Object

        'Find the hidden worksheet.
        Try
            HiddenWkst = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch excp As Exception
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
            HiddenWkst = Nothing
        End Try

        'Check to see if the worksheet does not exist.
        If IsNothing(HiddenWkst) Then
            Return False
        End If

        'Get a reference to the function form.
        Try

            CellFound = HiddenWkst.Cells.Find(DefaultFunctionalForm).Offset(0, 1)

            ' Only the exact text "None" reports that no functional form was chosen. A blank
            ' value cell compares as an empty string and so returns True. A number in the cell
            ' cannot be compared with "None", lands in the catch and returns False.
            If CellFound.Value = "None" Then
                Return False
            Else
                Return True
            End If
        Catch excp As Exception
            Return False
        End Try

    End Function

#End Region

#End Region

End Class 'ends Resource Allocation class
