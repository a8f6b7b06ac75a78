' Lays out and styles a template grid on an Excel worksheet: item labels run across the row iRow,
' factor labels run down column iCol beneath it, and weight-set labels sit to the right of the
' items, with a one-column gap between. The writers place every cell relative to the shared anchor
' range using iRow and iCol. The label getters pick their text from whichever template form is
' set. The formatters outline ranges passed in by callers, except FormatWeightsHeadings, which
' works out its own range, and each formatter traces its start and finish.
Imports PLUSManaged
Imports ConjointLib
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices
Imports System.Math

Partial Public Class GEAnalysis

#Region " Global Variables "

#End Region

#Region "   Add Template "

#Region "    Interactive "

	''' <summary>
	''' Format item headings in the GE analysis template.
	''' </summary>
	Private Sub FormatItemHeadings(ByVal fillInRange As Excel.Range)
		'interior color
		System.Diagnostics.Trace.WriteLine("       formatting item headings for " & fillInRange.Address.ToString & Now.ToString("H:mm:ss:ffff"))
		' Flush sends the start message to the listeners at once, so if an Excel call below
		' stalls, the trace still shows which range was being styled; the time follows the address
		' with no separator and counts ten-thousandths of a second.
		Trace.Flush()

		' Headings get a solid fill of palette colour index 15, and the pattern is set to solid so
		' the colour shows as a flat fill.
		fillInRange.Interior.ColorIndex = 15
		fillInRange.Interior.Pattern = Excel.XlPattern.xlPatternSolid

		fillInRange.BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin, Excel.XlColorIndex.xlColorIndexAutomatic)

		' A single-cell heading keeps only the outer box; otherwise vertical inner lines separate
		' headings that sit side by side in one row.
		If fillInRange.Columns.Count > 1 Or fillInRange.Rows.Count > 1 Then
			With fillInRange.Borders(Excel.XlBordersIndex.xlInsideVertical)
				.LineStyle = Excel.XlLineStyle.xlContinuous
				.Weight = Excel.XlBorderWeight.xlThin
				.ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
			End With
		End If

		System.Diagnostics.Trace.WriteLine("       formated item headings for " & fillInRange.Address.ToString & Now.ToString("H:mm:ss:ffff"))
		Trace.Flush()

	End Sub

	'add items to the GE analysis template
	Private Sub AddItemsText(Optional ByVal bFormula As Boolean = False)
		If bFormula Then

		Else
			' Each item label goes one column right of iCol, so with iCol 0 and three items the
			' labels fill offset columns 1 to 3 on row iRow, above the factor column's rows.
			For itm As Integer = 0 To iItems - 1
				wks.Columns(range.Column + itm + 1).ColumnWidth = 14
				SetCell(range.Offset(iRow, iCol + itm + 1), GetItems(itm), 10, False, False, 0, False, True, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter)
			Next
		End If
	End Sub

	''' <summary>
	''' Styles factor headings like item headings, except the inner lines are horizontal, because
	''' factor labels are stacked in one column.
	''' </summary>
	Private Sub FormatFactorsHeadings(ByVal fillInRange As Excel.Range)
		System.Diagnostics.Trace.WriteLine("       formatting factor headings for " & fillInRange.Address.ToString & Now.ToString("H:mm:ss:ffff"))
		Trace.Flush()

		fillInRange.Interior.ColorIndex = 15
		fillInRange.Interior.Pattern = Excel.XlPattern.xlPatternSolid

		fillInRange.BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin, Excel.XlColorIndex.xlColorIndexAutomatic)

		If fillInRange.Columns.Count > 1 Or fillInRange.Rows.Count > 1 Then
			With fillInRange.Borders(Excel.XlBordersIndex.xlInsideHorizontal)
				.LineStyle = Excel.XlLineStyle.xlContinuous
				.Weight = Excel.XlBorderWeight.xlThin
				.ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
			End With
		End If

		System.Diagnostics.Trace.WriteLine("       formated factor headings for " & fillInRange.Address.ToString & Now.ToString("H:mm:ss:ffff"))
		Trace.Flush()

	End Sub

	''' <summary>
	''' Writes one label per row starting the row below iRow in column iCol, so three factors land
	''' in rows iRow+1 to iRow+3.
	''' </summary>
	Private Sub AddHorFactorsText()
		For fct As Integer = 0 To iHorFactors - 1
			SetCell(range.Offset(iRow + fct + 1, iCol), GetHorizontalFactor(fct), 10, False, False, 0, False, True, XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter)
		Next
	End Sub

	''' <summary>
	''' Writes to the same cells as AddHorFactorsText, so if both run, the labels of the later call
	''' remain.
	''' </summary>
	Private Sub AddVerFactorsText()
		For fct As Integer = 0 To iVerFactors - 1
			SetCell(range.Offset(iRow + fct + 1, iCol), GetVerticalFactor(fct), 10, False, False, 0, False, True, XlHAlign.xlHAlignGeneral, XlHAlign.xlHAlignCenter)
		Next
	End Sub

	''' <summary>
	''' Data cells get no fill, only a grid: an outer box, vertical inner lines when there is more
	''' than one column, and horizontal inner lines when there is more than one row.
	''' </summary>
	Private Sub FormatDataArea(ByVal fillInRange As Excel.Range)
		System.Diagnostics.Trace.WriteLine("       formatting data area for " & fillInRange.Address.ToString & Now.ToString("H:mm:ss:ffff"))
		Trace.Flush()

		fillInRange.BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin, Excel.XlColorIndex.xlColorIndexAutomatic)

		If fillInRange.Columns.Count > 1 Then
			With fillInRange.Borders(Excel.XlBordersIndex.xlInsideVertical)
				.LineStyle = Excel.XlLineStyle.xlContinuous
				.Weight = Excel.XlBorderWeight.xlThin
				.ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
			End With
		End If

		If fillInRange.Rows.Count > 1 Then
			With fillInRange.Borders(Excel.XlBordersIndex.xlInsideHorizontal)
				.LineStyle = Excel.XlLineStyle.xlContinuous
				.Weight = Excel.XlBorderWeight.xlThin
				.ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
			End With
		End If

		System.Diagnostics.Trace.WriteLine("       formated data area for " & fillInRange.Address.ToString & Now.ToString("H:mm:ss:ffff"))
		Trace.Flush()

	End Sub

	''' <summary>
	''' Draws the same grid as FormatDataArea; only the trace text differs.
	''' </summary>
	Private Sub FormatMarketSizeDataArea(ByVal fillInRange As Excel.Range)
		System.Diagnostics.Trace.WriteLine("       formatting market size data area for " & fillInRange.Address.ToString & Now.ToString("H:mm:ss:ffff"))
		Trace.Flush()

		fillInRange.BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin, Excel.XlColorIndex.xlColorIndexAutomatic)

		If fillInRange.Columns.Count > 1 Then
			With fillInRange.Borders(Excel.XlBordersIndex.xlInsideVertical)
				.LineStyle = Excel.XlLineStyle.xlContinuous
				.Weight = Excel.XlBorderWeight.xlThin
				.ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
			End With
		End If

		If fillInRange.Rows.Count > 1 Then
			With fillInRange.Borders(Excel.XlBordersIndex.xlInsideHorizontal)
				.LineStyle = Excel.XlLineStyle.xlContinuous
				.Weight = Excel.XlBorderWeight.xlThin
				.ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
			End With
		End If

		System.Diagnostics.Trace.WriteLine("       formated market size data area for " & fillInRange.Address.ToString & Now.ToString("H:mm:ss:ffff"))
		Trace.Flush()

	End Sub
	Private Sub FormatWeightsHeadings()
		' The range covers one header cell per weight set, starting two columns past the last
		' item; with iCol 0, three items and two weight sets, it spans offset columns 5 to 6 on
		' row iRow.
		Dim fillInRange As Excel.Range = wks.Range(range.Offset(iRow, iCol + iItems + 2), range.Offset(iRow, iCol + iItems + 1 + iWeights))

		System.Diagnostics.Trace.WriteLine("       formatting weight headings for " & fillInRange.Address.ToString & Now.ToString("H:mm:ss:ffff"))
		Trace.Flush()

		fillInRange.Interior.ColorIndex = 15
		fillInRange.Interior.Pattern = Excel.XlPattern.xlPatternSolid

		fillInRange.BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin, Excel.XlColorIndex.xlColorIndexAutomatic)

		' With a single weight set the range is one cell, so no inner line is drawn.
		If fillInRange.Columns.Count > 1 Or fillInRange.Rows.Count > 1 Then
			With fillInRange.Borders(Excel.XlBordersIndex.xlInsideVertical)
				.LineStyle = Excel.XlLineStyle.xlContinuous
				.Weight = Excel.XlBorderWeight.xlThin
				.ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
			End With
		End If

		System.Diagnostics.Trace.WriteLine("       formated weight headings for " & fillInRange.Address.ToString & Now.ToString("H:mm:ss:ffff"))
		Trace.Flush()

	End Sub

	Private Sub AddWeightText()
		' A single weight set gets the fixed heading Weights instead of a GetWeights label, in the
		' same column the first of several sets would use.
		If iWeights = 1 Then
			wks.Columns(range.Offset(iRow, iCol + iItems + 2).Column).ColumnWidth = 14
			SetCell(range.Offset(iRow, iCol + iItems + 2), "Weights", 10, False, False, 0, False, True, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter)
		Else
			For wgt As Integer = 0 To iWeights - 1
				wks.Columns(range.Offset(iRow, iCol + iItems + wgt + 2).Column).ColumnWidth = 14
				SetCell(range.Offset(iRow, iCol + iItems + wgt + 2), GetWeights(wgt), 10, False, False, 0, False, True, XlHAlign.xlHAlignCenter, XlHAlign.xlHAlignCenter)
			Next
		End If

	End Sub

	''' <summary>
	''' Draws the same grid as FormatDataArea for the weight values block; only the trace text
	''' differs.
	''' </summary>
	Private Sub FormatWeightDataArea(ByVal fillInRange As Excel.Range)
		System.Diagnostics.Trace.WriteLine("       formatting weights data area for " & fillInRange.Address.ToString & Now.ToString("H:mm:ss:ffff"))
		Trace.Flush()

		fillInRange.BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThin, Excel.XlColorIndex.xlColorIndexAutomatic)

		If fillInRange.Columns.Count > 1 Then
			With fillInRange.Borders(Excel.XlBordersIndex.xlInsideVertical)
				.LineStyle = Excel.XlLineStyle.xlContinuous
				.Weight = Excel.XlBorderWeight.xlThin
				.ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
			End With
		End If

		If fillInRange.Rows.Count > 1 Then
			With fillInRange.Borders(Excel.XlBordersIndex.xlInsideHorizontal)
				.LineStyle = Excel.XlLineStyle.xlContinuous
				.Weight = Excel.XlBorderWeight.xlThin
				.ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
			End With
		End If

		System.Diagnostics.Trace.WriteLine("       formated weights data area for " & fillInRange.Address.ToString & Now.ToString("H:mm:ss:ffff"))
		Trace.Flush()

	End Sub

#End Region
#Region " Simple "
	''' <summary>
	''' frmSimpleTmpl takes priority: when it is set, a 1-based placeholder prompt is returned, so
	''' index 0 gives "Enter item 1 label here". Otherwise the entry at index in frmIATmpl's
	''' selected items list is used. With neither form set, an empty string is written.
	''' </summary>
	Private Function GetItems(ByVal index As Integer) As String
		If Not IsNothing(frmSimpleTmpl) Then
			Return "Enter item " & CStr(index + 1) & " label here"
		ElseIf Not IsNothing(frmIATmpl) Then
			Return frmIATmpl.SelItems.lst_Items.Items(index).ToString
		End If
		Return ""

	End Function

	''' <summary>
	''' Follows the same precedence as GetItems; horizontal and vertical factors share one prompt
	''' text, so on the simple template the two sets of prompts look the same.
	''' </summary>
	Private Function GetHorizontalFactor(ByVal index As Integer) As String
		If Not IsNothing(frmSimpleTmpl) Then
			Return "Enter factor " & CStr(index + 1) & " label here"
		ElseIf Not IsNothing(frmIATmpl) Then
			Return frmIATmpl.SelHorFactors.lst_Items.Items(index).ToString
		End If
		Return ""
	End Function

	Private Function GetVerticalFactor(ByVal index As Integer) As String
		If Not IsNothing(frmSimpleTmpl) Then
			Return "Enter factor " & CStr(index + 1) & " label here"
		ElseIf Not IsNothing(frmIATmpl) Then
			Return frmIATmpl.SelVerFactors.lst_Items.Items(index).ToString
		End If
		Return ""
	End Function

	''' <summary>
	''' Same precedence as GetItems; index 1 on the simple template yields "Enter label for weight
	''' set 2".
	''' </summary>
	Private Function GetWeights(ByVal index As Integer) As String
		If Not IsNothing(frmSimpleTmpl) Then
			Return "Enter label for weight set " & CStr(index + 1)
		ElseIf Not IsNothing(frmIATmpl) Then
			Return frmIATmpl.SelWeights.lst_Items.Items(index).ToString
		End If
		Return ""

	End Function

#End Region

#End Region

End Class
