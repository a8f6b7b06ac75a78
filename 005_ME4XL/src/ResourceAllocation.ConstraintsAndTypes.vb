' Turns per-segment minimum and maximum settings from a constraints form into optimizer
' constraints on worksheet cells, and keeps those settings in a hidden worksheet so they can be
' restored later. Cell positions come from parsing R1C1 address strings in GetRow and GetCol.
' EvaluateConstraints, GetTotalConstraintAddress and the save/load routines all rely on them. The
' hidden sheet named HiddenSheetName is shared state: GetTotalConstraintAddress and
' SaveDefaultConstraints create it when it is missing, while LoadDefaultConstraints quietly does
' nothing until a save has created it. Each segment's settings sit in one row from row 20 down,
' with min flag, min value, max flag and max value in columns 2 to 5.
Option Explicit On

Imports MEXLgui
Imports System.Diagnostics

Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel


Partial Public Class ResourceAllocation

#Region "Private constants"

#End Region

#Region "Private, Friend subroutines"

    ''' <summary>
    ''' Adds zero, one or two constraints for segment i at the cell offset from globalRng, advancing
    ''' the caller's iCons by the number added, so opt.Constraints must have room beyond iCons. For
    ''' example, min 5 with max 5 gives one Equal constraint, and min 2 with max 8 gives Greater 2
    ''' then Smaller 8.
    ''' </summary>
    Private Sub EvaluateConstraints(ByRef opt As Optimizer, ByRef globalRng As Object, ByRef iCons As Integer, _
            ByRef frmCons As frmRAConstraints, ByVal i As Integer, ByVal rowOffset As Integer, ByVal colOffset As Integer)

        If frmCons.IsMin(i) Or frmCons.IsMax(i) Then
            'create a box constraint for minimum
            opt.Constraints(iCons) = New Optimizer.TConstraint
            opt.Constraints(iCons).wks = globalRng.Worksheet
            opt.Constraints(iCons).Row = GetRow(globalRng) + rowOffset
            opt.Constraints(iCons).Col = GetCol(globalRng) + colOffset
            ' When only a maximum is set, the first constraint is Smaller and the second block
            ' below does not run.
            If frmCons.IsMin(i) Then
                opt.Constraints(iCons).BoundaryValue = frmCons.GetMin(i)
                If frmCons.IsMin(i) And frmCons.IsMax(i) And frmCons.GetMin(i) = frmCons.GetMax(i) Then
                    opt.Constraints(iCons).Type = ConstraintType.Equal
                Else
                    opt.Constraints(iCons).Type = ConstraintType.Greater
                End If
            Else
                opt.Constraints(iCons).BoundaryValue = frmCons.GetMax(i)
                opt.Constraints(iCons).Type = ConstraintType.Smaller
            End If
            iCons += 1

            ' A second constraint is needed only when both bounds are set and differ; equal bounds
            ' were already folded into a single Equal.
            If frmCons.IsMin(i) And frmCons.IsMax(i) And Not (frmCons.GetMin(i) = frmCons.GetMax(i)) Then
                'create a box constraint for maximum with <=
                opt.Constraints(iCons) = New Optimizer.TConstraint
                opt.Constraints(iCons).wks = globalRng.Worksheet
                opt.Constraints(iCons).Row = GetRow(globalRng) + rowOffset
                opt.Constraints(iCons).Col = GetCol(globalRng) + colOffset
                opt.Constraints(iCons).BoundaryValue = frmCons.GetMax(i)
                opt.Constraints(iCons).Type = ConstraintType.Smaller
                iCons += 1
            End If

        End If

    End Sub

#End Region


    'Save Constraint values here
#Region "Connstraint"
    ''' <summary>
    ''' Writes a SUM formula into cell row 2, column 10 of the hidden sheet and returns that cell.
    ''' The formula covers the row just below rngIn's first row across rngIn's columns. For example,
    ''' a range starting at R3C4 that is three columns wide gives SUM over R4C4 to R4C6.
    ''' </summary>
    Private Function GetTotalConstraintAddress(ByRef wb As Object, ByRef rngIn As Object) As Object
        Dim hc As Object
        Dim a As String
        Dim stCol As Integer
        Dim endCol As Integer
        Dim outVal As String
        Dim hid As Object
        Dim rowNum As Integer
        Try
            hid = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()

        Catch ex As Exception
            hid = wb.Worksheets.Add()
            hid.Visible = XlSheetVisibility.xlSheetHidden
            hid.Name = HiddenSheetName
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try

        a = rngIn.AddressLocal(, , XlReferenceStyle.xlR1C1)
        hc = hid.Cells(2, 10)
        ' The summed row is one below the range's top row, not the range's own row.
        rowNum = GetRow(rngIn) + 1
        stCol = GetCol(rngIn)
        endCol = stCol + rngIn.Columns.Count() - 1
        ' Single quotes in the sheet name are doubled so the quoted sheet reference stays valid.
        outVal = "=SUM('" & CStr(rngIn.Worksheet.Name).Replace("'", "''") & "'!R" & rowNum & "C" & stCol & ":R" & rowNum & "C" & endCol & ")"
        hc.Formula = outVal
        Return hc
    End Function
#End Region

    ''' <summary>
    ''' Takes the first cell of the R1C1 address, e.g. "R3C4" from "R3C4:R10C7", and returns the
    ''' digits between the leading R and the C, here 3.
    ''' </summary>
    Private Function GetRow(ByVal subrng As Object) As Integer
        Dim a As String
        Dim res As Integer
        a = subrng.Address(, , XlReferenceStyle.xlR1C1)
        If a.IndexOf(":") > 0 Then
            a = a.Substring(0, a.IndexOf(":"))
        End If
        res = CInt(a.Substring(1, a.IndexOf("C") - 1))
        Return res
    End Function

    ''' <summary>
    ''' Returns the digits after the C of the first cell in the R1C1 address, e.g. 4 for
    ''' "R3C4:R10C7".
    ''' </summary>
    Private Function GetCol(ByVal subrng As Object) As Integer
        Dim a As String
        Dim res As Integer
        a = subrng.Address(, , XlReferenceStyle.xlR1C1)
        If a.IndexOf(":") > 0 Then
            a = a.Substring(0, a.IndexOf(":"))
        End If
        res = CInt(a.Substring(a.IndexOf("C") + 1))
        Return res
    End Function

    ''' <summary>
    ''' Restores form settings from the rows SaveDefaultConstraints writes. The loop runs from 0 to
    ''' NumSegments inclusive, so it reads NumSegments + 1 rows.
    ''' </summary>
    Private Sub LoadDefaultConstraints(ByRef wb As Object, ByRef frm As frmRAConstraints)

        'load values saved originally from hidden worksheet on current workbook
        Dim hidSht As Object = Nothing
        Try
            hidSht = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()

        Catch ex As Exception
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try

        ' A workbook without the hidden sheet leaves the form's current values untouched.
        If IsNothing(hidSht) Then
            Exit Sub
        End If

        'read SAVECON
        For iSeg As Integer = 0 To frm.NumSegments
            ' The minimum checkbox is cleared only when the cell holds a numeric zero; any other
            ' content checks it.
            If hidSht.Cells(20 + iSeg, 2).Value = 0 And IsNumeric(hidSht.Cells(20 + iSeg, 2).Value) Then
                frm.segmentArray(iSeg).cbMinimum.Checked = False
            Else
                frm.segmentArray(iSeg).cbMinimum.Checked = True
            End If
            ' Stored values are copied only when numeric, so text in a value cell keeps the form's
            ' existing number.
            If IsNumeric(hidSht.Cells(20 + iSeg, 3).Value) Then
                frm.segmentArray(iSeg).numMinimum.Value = CDec(hidSht.Cells(20 + iSeg, 3).Value)
            End If
            ' Unlike the minimum, the maximum checkbox is set only when the cell equals exactly 1.
            If hidSht.Cells(20 + iSeg, 4).Value = 1 Then
                frm.segmentArray(iSeg).cbMaximum.Checked = True
            Else
                frm.segmentArray(iSeg).cbMaximum.Checked = False
            End If
            If IsNumeric(hidSht.Cells(20 + iSeg, 5).Value) Then
                frm.segmentArray(iSeg).numMaximum.Value = CDec(hidSht.Cells(20 + iSeg, 5).Value)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes the form's settings into the hidden sheet, creating that sheet when the workbook
    ''' lacks it. It uses the same rows and columns that LoadDefaultConstraints reads.
    ''' </summary>
    Private Sub SaveDefaultConstraints(ByRef wb As Object, ByRef frm As frmRAConstraints)

        'save values into hidden worksheet on current workbook
        Dim hidSht As Object
        Try
            hidSht = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()

        Catch ex As Exception
            hidSht = wb.Worksheets.Add()
            hidSht.Visible = XlSheetVisibility.xlSheetHidden
            hidSht.Name = HiddenSheetName
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try

        If IsNothing(hidSht) Then
            Exit Sub
        End If

        'write SAVECON
        For iSeg As Integer = 0 To frm.NumSegments
            If frm.segmentArray(iSeg).cbMinimum.Checked Then
                hidSht.Cells(20 + iSeg, 2).Value = 1
            Else
                hidSht.Cells(20 + iSeg, 2).Value = 0
            End If
            hidSht.Cells(20 + iSeg, 3).Value = frm.segmentArray(iSeg).numMinimum.Value
            If frm.segmentArray(iSeg).cbMaximum.Checked Then
                hidSht.Cells(20 + iSeg, 4).Value = 1
            Else
                hidSht.Cells(20 + iSeg, 4).Value = 0
            End If
            hidSht.Cells(20 + iSeg, 5).Value = frm.segmentArray(iSeg).numMaximum.Value
        Next

    End Sub

    ''' <summary>
    ''' Holds the segment count and several cell ranges as plain strings, each starting empty.
    ''' </summary>
    Public Class RAPreferences
        Public NoOfSegments As String = String.Empty
        Public BaseScenarioCellRange As String = String.Empty
        Public RecommendedScenarioCellRange As String = String.Empty
        Public CostsAndGrossMarginsCellRange As String = String.Empty
        Public TargetCellRange As String = String.Empty
        Public CalibrationRange As String = String.Empty
    End Class

    ''' <summary>
    ''' Numbers the steps of the analysis from 1 to 5 in the order they are listed.
    ''' </summary>
    Enum AnalysisStep
        Analysis = 1
        Scenarios = 2
        TargetCell = 3
        Constraints = 4
        Run = 5
    End Enum

    Enum ConsType
        Hi = 1
        Low = 2
    End Enum

    Enum ResponseModel
        AdBudg = 1
        Logit = 2
        Exp = 3
    End Enum

    Private Enum enCalibration
        Relative = 0
        Absolute = 1
    End Enum

    Private Enum enReAllocation
        None = 0
        SimpleTemplate = 1
        InteractiveTemplate = 2
        ResponseCurve = 3
        Analysis = 4
    End Enum

    Private Enum enSection
        None = 0
        BaseScenario = 1
        RecommendedScenario = 2
        CostsAndGrossMargins = 3
    End Enum

End Class
