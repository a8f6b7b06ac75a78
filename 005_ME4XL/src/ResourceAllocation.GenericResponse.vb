' Dispatches curve sums and single-point evaluations to whichever response model `_model` selects
' (AdBudg, Exp or Logit). It also scans a calibration range to see whether a segment's effort and
' outcome columns are relative, meaning they read 1 at the middle row. `GenericSum` and
' `GenericFunc` share `_model`, and `CheckRelativity` sets the two relativity flags.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Partial Public Class ResourceAllocation

#Region " Fields "

	''' <summary>
	''' Both dispatchers branch on this, and a value matching no case makes them return 0.
	''' </summary>
	Private _model As ResourceAllocation.ResponseModel

	Private _relativeEffort As Boolean
	Private _relativeOutcome As Boolean

#End Region

#Region " Public Methods "

	Public Function GenericSum(ByRef params() As Double, ByRef values(,) As Double, ByRef constraints(,) As Double) As Double
		Dim answer As Double = 0
		Select Case _model
			Case ResponseModel.AdBudg
				answer = AdbudgSum(params, values, constraints)
			Case ResponseModel.Exp
				answer = ExponentSum(params, values, constraints)
			Case ResponseModel.Logit
				answer = LogitSum(params, values, constraints)
		End Select
		Return answer
	End Function

	Public Function GenericFunc(ByVal x As Double, ByRef params() As Double, ByRef values(,) As Double, Optional ByVal shift As Boolean = True) As Double
		Dim answer As Double = 0
		' Integer conversion rounds halves to even, so an upper bound of 5 gives row 3 and an
		' upper bound of 4 gives row 2.
		Dim iMid As Integer = (1 + values.GetUpperBound(0)) / 2
		Dim d As Double
		Select Case _model
			Case ResponseModel.AdBudg
				If shift = True Then
					answer = ModAdbudg(values(iMid, 1), params(0), values(1, 0), params(1), params(2))
					' Offsets the third argument by the gap between the middle row's column 0
					' value and the model's value at its column 1 value; Exp and Logit always
					' shift, ignoring `shift`.
					d = values(iMid, 0) - answer + values(1, 0)
					answer = ModAdbudg(x, params(0), d, params(1), params(2))
				Else
					answer = ModAdbudg(x, params(0), values(1, 0), params(1), params(2))
				End If
			Case ResponseModel.Exp
				answer = ModExponent(values(iMid, 1), params(0), values(1, 0), params(1))
				d = values(iMid, 0) - answer + values(1, 0)
				answer = ModExponent(x, params(0), d, params(1))

			Case ResponseModel.Logit
				answer = ModLogit(values(iMid, 1), params(0), values(1, 0), params(1), params(2))
				d = values(iMid, 0) - answer + values(1, 0)
				answer = ModLogit(x, params(0), d, params(1), params(2))
		End Select
		Return answer
	End Function

	Private Sub CheckRelativity(ByRef rngCal As Range, ByVal iSeg As Integer)
		Dim objEffort As Object
		Dim objOutcome As Object
		Dim i As Integer
		Dim [iF], iT As Integer

		[iF] = 2
		iT = rngCal.Rows.Count
		For i = [iF] To iT
			Trace.WriteLine("        Checking for Relativity on " & i & "...")
			Trace.Flush()
			' Each segment owns two adjacent columns, so `iSeg` 2 reads columns 3 and 4; rows
			' start at 2.
			objEffort = rngCal.Cells(i, (iSeg - 1) * 2 + 1).Value
			objOutcome = rngCal.Cells(i, (iSeg - 1) * 2 + 2).Value
			Trace.WriteLine("        Got objects")
			Trace.Flush()

			If objEffort Is Nothing Or objOutcome Is Nothing Then
				Trace.WriteLine("    ... but they are nothing")
				Trace.Flush()
				' Stops at the first empty cell, leaving both flags untouched.
				Exit Sub
			Else
				If (objEffort.GetType Is GetType(Decimal) Or objEffort.GetType Is GetType(Double) Or objEffort.GetType Is GetType(String)) And _
					(objOutcome.GetType Is GetType(Decimal) Or objOutcome.GetType Is GetType(Double) Or objOutcome.GetType Is GetType(String)) Then
					' Only the middle row is tested, so 10 rows gives row 6; an odd count gives a
					' fractional target that no row matches.
					If i = rngCal.Rows.Count / 2 + 1 Then
						If TextToDouble(objEffort) = 1 Then
							_relativeEffort = True
						End If
						If TextToDouble(objOutcome) = 1 Then
							_relativeOutcome = True
						End If
						Exit For
					End If
				End If
			End If
			Trace.WriteLine("        Checked for Relativity on " & i & " and not relative yet.")
			Trace.Flush()
		Next
	End Sub

#End Region

End Class
