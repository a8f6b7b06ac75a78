' Converts text cell entries to numbers and supplies three response-curve models with
' least-squares objectives for fitting resource-response data. Each *Sum function takes a
' parameter array, a data table whose rows from 1 onward hold a response in column 0 and an input
' in column 1, and a constraints table, and returns an error to minimise. Each objective first
' sets the base level so the curve passes exactly through a middle reference row, then sums
' residuals over the rows. DirtyAdbudg fills starting parameters in the order AdbudgSum reads
' them: 0 scale, 1 exponent, 2 denominator.
Imports System.Math
Partial Public Class ResourceAllocation
    ''' <summary>
    ''' TextToDouble matches this case-insensitively and maps it to 1.
    ''' </summary>
    Private Const _currEffStr As String = "Current effort"
    ''' <summary>
    ''' Extra weight on the last row's squared residual in AdbudgSum, added to its ordinary squared
    ''' term.
    ''' </summary>
    Private _maxCon As Double
    ''' <summary>
    ''' Extra weight on the first row's squared residual in AdbudgSum.
    ''' </summary>
    Private _minCon As Double
    Private Function TextToDouble(ByRef vcell As Object) As Double
        ' With a top of 1, a saturation entry becomes 3.
        Return TextToDouble(vcell, 1.0)
    End Function
    ''' <summary>
    ''' Numeric entries convert directly; keywords compare case-insensitively, with saturation
    ''' giving three times top, none giving 0 and the current-effort text giving 1; anything else
    ''' throws.
    ''' </summary>
    Private Function TextToDouble(ByRef vcell As Object, ByVal top As Double) As Double
        If IsNumeric(vcell) Then Return CDbl(vcell)
        If vcell.ToString.ToUpper = "SATURATION" Then Return 3 * top
        If vcell.ToString.ToUpper = "NONE" Then Return 0
        If vcell.ToString.ToUpper = _currEffStr.ToUpper Then Return 1
        Throw New Exception("REAL01000: Invalid cell entry for " & vcell.ToString)
    End Function
    Private Sub DirtyAdbudg(ByRef params() As Double, ByRef values(,) As Double, ByRef constraints(,) As Double)
        '******************************************
        'This evaluates the initial parameter values using a simple 
        'secant method
        '******************************************
        'Get the data points with largest and smallest amount of the resource
        Dim c0, d0 As Double
        Dim eff0 As Double = values(2, 0)
        Dim effc As Double = values(4, 0)
        ' The two fitted points sit at inputs 1 - dmax and 1 + dmax, so dmax must stay below 1 for
        ' Log(1 - dmax) and the fractional powers to be defined.
        Dim dmax As Double = values(2, 1) / values(3, 1)

        Dim b1 As Double = values(1, 0)
        Dim c1 As Double = values(5, 0) - values(1, 0)
        ' At input 1, x^c is 1 for every exponent, so this makes b1 + c1/(d0 + 1) equal 1; e.g. b1
        ' = 0.5, c1 = 1 gives d0 = 1 and 0.5 + 1/2 = 1.
        d0 = c1 / (1 - b1) - 1
        Dim t3 As Double
        Dim i As Integer
        Dim cnew As Double
        Dim cmin As Double = 1.8
        Dim cmax As Double = 2.2

        '############################################
        t3 = Pow(1 - dmax, cmin)
        Dim tnew As Double
        ' Each term is a residual times x^c ln x / (d0 + x^c)^2, the curve's derivative with
        ' respect to the exponent without its constant c1*d0 factor, so t1 is proportional to the
        ' squared-error gradient at exponent 1.8.
        Dim t1 As Double = (b1 - eff0 + c1 * t3 / (d0 + t3)) * t3 * Log(1 - dmax) / (d0 + t3) / (d0 + t3)
        t3 = Pow(1 + dmax, cmin)
        t1 += (b1 - effc + c1 * t3 / (d0 + t3)) * t3 * Log(1 + dmax) / (d0 + t3) / (d0 + t3)

        t3 = Pow(1 - dmax, cmax)
        Dim t2 As Double = (b1 - eff0 + c1 * t3 / (d0 + t3)) * t3 * Log(1 - dmax) / (d0 + t3) / (d0 + t3)
        t3 = Pow(1 + dmax, cmax)
        t2 += (b1 - effc + c1 * t3 / (d0 + t3)) * t3 * Log(1 + dmax) / (d0 + t3) / (d0 + t3)

        ' Secant search for the exponent where that gradient is zero, at most 21 steps, keeping
        ' the last two exponents in cmin/cmax and their gradients in t1/t2.
        For i = 0 To 20
            If Abs(t2) < 0.00000001 Then Exit For
            ' e.g. t1 = 2 at 1.8 and t2 = -2 at 2.2 give (4.4 + 3.6) / 4 = 2.0.
            cnew = (t1 * cmax - t2 * cmin) / (t1 - t2)
            t3 = Pow(1 - dmax, cnew)
            tnew = (b1 - eff0 + c1 * t3 / (d0 + t3)) * t3 * Log(1 - dmax) / (d0 + t3) / (d0 + t3)
            t3 = Pow(1 + dmax, cnew)
            tnew += (b1 - effc + c1 * t3 / (d0 + t3)) * t3 * Log(1 + dmax) / (d0 + t3) / (d0 + t3)

            t1 = t2
            cmin = cmax
            t2 = tnew
            cmax = cnew
        Next

        '############################################################
        If Abs(t2) > 0.00000001 Or cmax > 10 Or cmax < 0.1 Then
            ' Reached when the gradient stays above 1e-8 or the exponent leaves 0.1 to 10; the
            ' squared errors at a steep exponent of 20 and a flat one of 0.05 decide between the
            ' bounds 10 and 0.1.
            Trace.WriteLine("Did not converge!")
            t3 = Pow(1 - dmax, 20.0)
            Dim b0max As Double = b1 + c1 * t3 / (t3 + d0) - eff0
            b0max = b0max * b0max
            t3 = Pow(1 + dmax, 20.0)

            b0max += (b1 + c1 * t3 / (t3 + d0) - effc) * (b1 + c1 * t3 / (t3 + d0) - effc)

            t3 = Pow(1 - dmax, 0.05)
            Dim b0min As Double = b1 + c1 * t3 / (t3 + d0) - eff0
            b0min = b0min * b0min

            t3 = Pow(1 + dmax, 0.05)

            b0min += (b1 + c1 * t3 / (t3 + d0) - effc) * (b1 + c1 * t3 / (t3 + d0) - effc)
            If b0min < b0max Then
                c0 = 0.1
            Else
                c0 = 10
            End If
        Else
            c0 = cmax
        End If
        ' No base level is stored, because each objective recomputes it from the reference row.
        params(0) = c1
        params(1) = c0
        params(2) = d0
    End Sub
    Private Function AdbudgSum(ByRef params() As Double, ByRef values(,) As Double, ByRef constraints(,) As Double) As Double
        '##############################################
        'My storage is awful. This is dictated by my desire to access the parameters directly
        'index is the parameter set
        'the first index is by array position
        '0 -> c1
        '1 -> c0
        '2 -> d0
        '###############################################
        Dim sum As Double = 0.0
        Dim x, t As Double
        Dim i As Integer

        'First calculate b0 from the reference point
        Dim eff0 As Double = constraints(1, 0)
        Dim effMax As Double = constraints(2, 0)
        ' CInt rounds halves to even: an upper bound of 5 gives row 3, 4 gives row 2 (2.5) and 6
        ' gives row 4 (3.5).
        Dim refPnt As Integer = CInt(((1 + values.GetUpperBound(0)) / 2))
        x = values(refPnt, 1)
        t = ModAdbudg(x, params(0), values(1, 0), params(1), params(2))
        ' The curve is linear in b, so shifting the base by values(refPnt, 0) minus the curve
        ' value makes it hit the reference point exactly.
        Dim b0 As Double = values(refPnt, 0) - t + values(1, 0)

        'Now evaluate the objective function, including the constraints
        For i = 1 To values.GetUpperBound(0)
            x = values(i, 1)
            t = ModAdbudg(x, params(0), b0, params(1), params(2))
            sum += (t - values(i, 0)) * (t - values(i, 0))
            If i = 1 Then
                ' The first row's squared miss is counted again with weight _minCon, pulling the
                ' curve towards that end.
                sum += _minCon * (t - values(i, 0)) * (t - values(i, 0))
                'Reset the constraint
                If Abs(t - values(i, 0)) > 0.0000000001 Then
                    ' A miss above 1e-10 is recorded and the stored factor grows by 1%, so every
                    ' evaluation can change constraints.
                    constraints(1, 1) = Abs(t - values(i, 0))
                    constraints(1, 0) *= 1.01
                End If
            End If
            If i = values.GetUpperBound(0) Then
                sum += _maxCon * (t - values(i, 0)) * (t - values(i, 0))
                'Reset the constraint
                If Abs(t - values(i, 0)) > 0.0000000001 Then
                    constraints(2, 1) = Abs(t - values(i, 0))
                    constraints(2, 0) *= 1.01
                End If
            End If
        Next
        Return sum
    End Function
    Private Function ModAdbudg(ByVal x As Double, ByVal a As Double, ByVal b As Double, ByVal c As Double, ByVal d As Double) As Double
        Dim t As Double
        t = Math.Pow(x, c)
        ' For positive c this is b at x = 0 and approaches b + a as x grows; the curve is halfway
        ' where x^c equals d.
        ModAdbudg = b + a * t / (d + t)
    End Function
    Private Function ExponentSum(ByRef params() As Double, ByRef values(,) As Double, ByRef constraints(,) As Double) As Double
        '##############################################
        'My storage is awful. This is dictated by my desire to access the parameters directly
        'index is the parameter set
        'the first index is by array position
        '0 -> c1
        '1 -> c0
        '##############################################
        Dim sum As Double = 0.0
        Dim x, t As Double
        Dim i, refPnt As Integer
        Dim b0 As Double
        'First calculate b0 from the reference point
        'now evaluate the objective function
        refPnt = CInt((1 + values.GetUpperBound(0)) / 2)
        x = values(refPnt, 1)
        t = ModExponent(x, params(0), values(1, 0), params(1))
        ' Same base-level anchoring as AdbudgSum, for the exponential model.
        b0 = values(refPnt, 0) - t + values(1, 0)

        For i = 1 To values.GetUpperBound(0)
            x = values(i, 1)
            t = ModExponent(x, params(0), b0, params(1))
            If i = values.GetUpperBound(0) Then
                ' The last row adds half its absolute miss: misses under 0.5 count more than their
                ' square would, larger ones less.
                sum += Abs(t - values(i, 0)) / 2
            Else
                sum += (t - values(i, 0)) * (t - values(i, 0))
            End If
        Next

        ' NaN or minus infinity would not score as a large error, so such parameter sets get the
        ' largest double instead.
        If Double.IsNaN(sum) Or Double.IsNegativeInfinity(sum) Then
            sum = Double.MaxValue
        End If
        Return sum
    End Function
    Private Function ModExponent(ByVal x As Double, ByVal a As Double, ByVal b As Double, ByVal c As Double) As Double
        Dim t As Double
        t = Exp(-c * x)
        ' For positive c this equals b at x = 0 and approaches b + a as x grows.
        ModExponent = b + a * (1 - t)
    End Function
    Private Function LogitSum(ByRef params() As Double, ByRef values(,) As Double, ByRef constraints(,) As Double) As Double
        '##############################################
        'My storage is awful. This is dictated by my desire to access the parameters directly
        'index is the parameter set
        'the first index is by array position
        '0 -> c1
        '1 -> c0
        '2 -> d0
        '###############################################
        Dim sum As Double = 0.0
        Dim x, t As Double
        Dim i, refPnt As Integer
        Dim b0 As Double

        'First calculate b0 from the reference point

        'now evaluate the objective function
        refPnt = CInt((1 + values.GetUpperBound(0)) / 2)
        x = values(refPnt, 1)
        t = ModLogit(x, params(0), values(1, 0), params(1), params(2))
        ' Same anchoring again; this objective is a plain sum of squared residuals with no
        ' end-point terms.
        b0 = values(refPnt, 0) - t + values(1, 0)

        For i = 1 To values.GetUpperBound(0)
            x = values(i, 1)
            t = ModLogit(x, params(0), b0, params(1), params(2))
            sum += (t - values(i, 0)) * (t - values(i, 0))
        Next

        Return sum
    End Function

    Private Function ModLogit(ByVal x As Double, ByVal a As Double, ByVal b As Double, ByVal c As Double, ByVal d As Double) As Double
        Dim t As Double
        t = Exp(-c * x - d)
        ' Logistic curve lying between b and b + a, halfway at x = -d/c, where the exponent is
        ' zero.
        Return (b + a / (1 + t))
    End Function
End Class
