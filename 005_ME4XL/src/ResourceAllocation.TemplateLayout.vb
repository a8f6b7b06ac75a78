' Builds a resource-allocation template on the _wksRATmpl worksheet, starting at B2.
' FormatTemplate resets the row/column offsets, then writes three sections in order (base
' scenario, recommended scenario, costs and gross margins) through FormatScenarios, moving the row
' offset down between them. It then links the sections with SUMPRODUCT formulas that weight effort
' by cost and outcome by margin. SetCell applies value and formatting to one cell in a single
' call.
Option Explicit On
Imports Microsoft.Office.Interop
Partial Public Class ResourceAllocation
#Region "Class Declaration"

    ' Workbook, and object variables
    ' Input variables

    ' Counter variables
    Private _iRow As Integer ' current template row
    ''' <summary>
    ''' Row and column offsets, relative to _rngTmpl, where the next block of the template is
    ''' written; FormatTemplate resets both to zero.
    ''' </summary>
    Private _iCol As Integer ' current template column
    Private _rngTmpl As Object ' current template range

    ''' <summary>
    ''' Resized in FormatTemplate to _iSegments + 1 entries, indexes 0 through _iSegments.
    ''' </summary>
    Private _sColumnHeaderAddress() As String

    ' Strings holding template labels

    Private _rngSumOfBaseEffort As Object
    Private _rngSumOfBaseOutcome As Object
    Private _sSumOfRecommendedEffortRange As String
    Private _sSumOfRecommendedOutcomeRange As String
    Private _sSumOfCostRange As String
    Private _sSumOfMarginRange As String

    ''' <summary>
    ''' Cells that receive the cost- and margin-weighted totals; they must hold ranges before the
    ''' formulas at the end of FormatTemplate are assigned.
    ''' </summary>
    Private _rngTotalBaseEffort As Object ' Variables for named cell ranges in the spreadsheet
    Private _rngTotalBaseOutcome As Object
    Private _rngTotalRecommendedEffort As Object
    Private _rngTotalRecommendedOutcome As Object

#End Region
#Region "Formatting methods"

#Region "Cell formatting"

    ''' <summary>
    ''' Cells are left unlocked by default, so they stay editable if the sheet is protected; pass
    ''' locked True for calculated cells.
    ''' </summary>
    Private Sub SetCell(ByVal rng As Object, ByVal value As String,
                        Optional ByVal size As Integer = 10,
                        Optional ByVal bold As Boolean = False,
                        Optional ByVal italic As Boolean = False,
                        Optional ByVal colorIndex As Integer = 0,
                        Optional ByVal locked As Boolean = False,
                        Optional ByVal wrapText As Boolean = False,
                        Optional ByVal HorAlign As Excel.XlHAlign = Excel.XlHAlign.xlHAlignGeneral,
                        Optional ByVal VerAlign As Excel.XlHAlign = Excel.XlHAlign.xlHAlignCenter,
                        Optional ByVal NumFormat As String = "General")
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

#End Region
#Region "Write template"

    Private Sub FormatTemplate()

        ' Reset counter
        _iRow = 0 : _iCol = 0

        Trace.WriteLine("    Starting to write actual template" & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        ' Set reference to target range
        _rngTmpl = _wksRATmpl.Range("B2")
        ' Widens whichever sheet column holds the current offset cell, which is B while both
        ' offsets are zero.
        With _wksRATmpl.Columns(_rngTmpl.Offset(_iRow, _iCol).Column)
            'Set label column width
            .ColumnWidth = 20
        End With


        Dim sLabel As String

        Trace.WriteLine("       Creating " & sLabel & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        ' Sized before any section is written, so each section can record its header addresses.
        ReDim _sColumnHeaderAddress(_iSegments)

        ' Add base scenario
        sLabel = "Base Scenario"
        FormatScenarios(sLabel, "Enter effort and outcome values for the base scenario, which will be used for calibration first, and as a benchmark later.", enSection.BaseScenario)

        ' Moves five rows below the offset the base section left, leaving a gap before the next
        ' section.
        _iRow = _iRow + 3 + 2

        ' Add recommended scenario
        sLabel = "Recommended Scenario"
        FormatScenarios(sLabel, "This area will contain recommended effort and predicted outcome values.", enSection.RecommendedScenario)

        _iRow = _iRow + 3 + 2

        ' Add cost and margin input
        sLabel = "Costs and Gross Margins"
        Dim sText As String

        ' Only the simple and interactive template jobs are handled; any other job stops here,
        ' before the costs section is written.
        If _CurrentJob = enReAllocation.SimpleTemplate Then
            sText = "Enter the cost of one additional effort unit, and the gross margin of one additional outcome unit."
        ElseIf _CurrentJob = enReAllocation.InteractiveTemplate Then
            sText = "Enter the cost of one additional unit of " & _sEffortUnit & ", and the gross margin of one additional unit of " & _sOutcomeUnit & "."
        Else
            Throw New Exception("Error code RAFTE-33:  Unhandled job type.")
        End If

        FormatScenarios(sLabel, sText, enSection.CostsAndGrossMargins)
        ' Address returns an absolute reference such as "$C$5:$F$5", and removing "$" makes it
        ' "C5:F5". SUMPRODUCT then adds the pairwise products, so effort 2 and 3 with costs 10 and
        ' 20 give 80.
        _rngTotalBaseEffort.Formula = "=SUMPRODUCT(" & _rngSumOfBaseEffort.Address(, , Excel.XlReferenceStyle.xlA1).Replace("$", "") & "," & _sSumOfCostRange & ")"
        _rngTotalBaseEffort.Locked = True
        _rngTotalBaseOutcome.Formula = "=SUMPRODUCT(" & _rngSumOfBaseOutcome.Address(, , Excel.XlReferenceStyle.xlA1).Replace("$", "") & "," & _sSumOfMarginRange & ")"
        _rngTotalBaseOutcome.Locked = True
        ' The recommended totals use stored address strings rather than ranges, so they are
        ' stripped of "$" in the same way.
        _rngTotalRecommendedEffort.Formula = "=SUMPRODUCT(" & _sSumOfRecommendedEffortRange.Replace("$", "") & "," & _sSumOfCostRange & ")"
        _rngTotalRecommendedEffort.Locked = True
        _rngTotalRecommendedOutcome.Formula = "=SUMPRODUCT(" & _sSumOfRecommendedOutcomeRange.Replace("$", "") & "," & _sSumOfMarginRange & ")"
        _rngTotalRecommendedOutcome.Locked = True


    End Sub


#End Region

#End Region

End Class
