' Downhill simplex minimisation with simulated annealing.  With a temperature of 0 it is the plain
' Nelder-Mead simplex.  Shared by the Bass, Pricing and Resource Allocation fits.


''' <summary>
''' Minimises funk over ndim parameters by a simplex of ndim + 1 vertices. At a temperature above 0
''' the values of the kept vertices are raised, and those of new trial points lowered, by a random
''' thermal amount, so the simplex can climb out of a local minimum.
''' </summary>
Public Class Amebsa

    Delegate Function ObjFunc(ByRef params As Double(), ByRef values As Double(,), ByRef constraints As Double(,)) As Double

    ' Started from the first seed passed in, then carried on across calls on this instance.
    Private _rnd As System.Random

    ' Keeps the relative spread finite when the best and worst values are both 0.
    Private Const TINY As Double = 1.0E-20

    Sub amebsa(ByVal funk As ObjFunc, _
        ByRef values As Double(,), _
        ByRef constraints As Double(,), _
        ByVal ndim As Integer, ByRef p As Double(,), ByRef y As Double(), ByRef pb As Double(), ByRef yb As Double, _
        ByRef iter As Integer, ByVal ftol As Double, ByVal temptr As Double, ByVal seed As Integer)
        ' ndim = number of parameters; vertices are rows 0..ndim of p, parameters columns 0..ndim-1.
        '        Larger arrays may be passed; rows and columns beyond these are not touched.
        ' p = starting simplex (in), final simplex with the best vertex in row 0 (out)
        ' y = funk at the rows of p (in and out)
        ' pb, yb = best point and value ever met; yb must come in as a value no better than the
        '          best vertex, e.g. the lowest y.
        ' iter = maximum number of function evaluations (in); evaluations left (out), > 0 when
        '        the relative spread of the vertex values fell below ftol, <= 0 when it did not.
        ' ftol = tolerance on 2|yhi - ylo| / (|yhi| + |ylo|)
        ' temptr = temperature of the thermal fluctuations; 0 for none
        ' seed = seed of the random fluctuations
        ' values, constraints = handed unchanged to funk

        Dim i, j, ihi, ilo As Integer
        Dim mpts As Integer = ndim + 1
        Dim psum(ndim - 1) As Double
        Dim pt(ndim - 1) As Double
        Dim ylo, yhi, ynhi, yt, ytry, ysave, rtol As Double

        If IsNothing(_rnd) Then _rnd = New System.Random(seed)

        ' The best starting vertex counts as met.
        For i = 0 To mpts - 1
            If y(i) <= yb Then
                yb = y(i)
                For j = 0 To ndim - 1
                    pb(j) = p(i, j)
                Next
            End If
        Next

        GetPsum(p, ndim, psum)

        Do
            ' Rank the vertices on their values plus a positive thermal fluctuation.
            ilo = 0
            ihi = 1
            ylo = y(0) + Fluctuation(temptr)
            ynhi = ylo
            yhi = y(1) + Fluctuation(temptr)
            If ylo > yhi Then
                ihi = 0
                ilo = 1
                ynhi = yhi
                yhi = ylo
                ylo = ynhi
            End If
            For i = 2 To mpts - 1
                yt = y(i) + Fluctuation(temptr)
                If yt <= ylo Then
                    ilo = i
                    ylo = yt
                End If
                If yt > yhi Then
                    ynhi = yhi
                    ihi = i
                    yhi = yt
                ElseIf yt > ynhi Then
                    ynhi = yt
                End If
            Next

            rtol = 2.0 * Math.Abs(yhi - ylo) / (Math.Abs(yhi) + Math.Abs(ylo) + TINY)
            If rtol < ftol Or iter <= 0 Then
                ' Put the best vertex in row 0.
                yt = y(0)
                y(0) = y(ilo)
                y(ilo) = yt
                For j = 0 To ndim - 1
                    yt = p(0, j)
                    p(0, j) = p(ilo, j)
                    p(ilo, j) = yt
                Next
                Exit Do
            End If

            iter -= 2
            ' Reflect the worst vertex through the centroid of the others.
            ytry = Amotsa(funk, values, constraints, p, y, psum, ndim, pb, yb, ihi, yhi, -1.0, temptr)
            If ytry <= ylo Then
                ' Better than the best: try going twice as far.
                ytry = Amotsa(funk, values, constraints, p, y, psum, ndim, pb, yb, ihi, yhi, 2.0, temptr)
            ElseIf ytry >= ynhi Then
                ' Worse than the second worst: contract halfway towards the centroid.
                ysave = yhi
                ytry = Amotsa(funk, values, constraints, p, y, psum, ndim, pb, yb, ihi, yhi, 0.5, temptr)
                If ytry >= ysave Then
                    ' Nothing helped: shrink every vertex halfway towards the best one.
                    For i = 0 To mpts - 1
                        If i <> ilo Then
                            For j = 0 To ndim - 1
                                p(i, j) = 0.5 * (p(i, j) + p(ilo, j))
                                pt(j) = p(i, j)
                            Next
                            y(i) = funk(pt, values, constraints)
                            If y(i) <= yb Then
                                yb = y(i)
                                pt.CopyTo(pb, 0)
                            End If
                        End If
                    Next
                    iter -= ndim
                    GetPsum(p, ndim, psum)
                End If
            Else
                ' Only one evaluation was used.
                iter += 1
            End If
        Loop

        Trace.WriteLine("    Amebsa: best value " & yb.ToString & ", evaluations left " & iter.ToString)
        Trace.Flush()

    End Sub

    ''' <summary>
    ''' Column sums of the ndim + 1 vertices.
    ''' </summary>
    Private Sub GetPsum(ByRef p As Double(,), ByVal ndim As Integer, ByRef psum As Double())
        Dim i, j As Integer
        Dim sum As Double
        For j = 0 To ndim - 1
            sum = 0.0
            For i = 0 To ndim
                sum += p(i, j)
            Next
            psum(j) = sum
        Next
    End Sub

    ''' <summary>
    ''' A positive random amount of mean temptr (0 at temperature 0).
    ''' </summary>
    Private Function Fluctuation(ByVal temptr As Double) As Double
        If temptr = 0.0 Then Return 0.0
        ' 1 - NextDouble lies in (0, 1], so the logarithm stays finite.
        Return -temptr * Math.Log(1.0 - _rnd.NextDouble)
    End Function

    ''' <summary>
    ''' Moves the worst vertex ihi along the line through the centroid of the others, by factor fac
    ''' (-1 reflects, 2 expands, 0.5 contracts), and keeps the new point if, lowered by a thermal
    ''' fluctuation, it beats the worst. Returns that lowered value.
    ''' </summary>
    Private Function Amotsa(ByVal funk As ObjFunc, ByRef values As Double(,), ByRef constraints As Double(,), _
        ByRef p As Double(,), ByRef y As Double(), ByRef psum As Double(), ByVal ndim As Integer, _
        ByRef pb As Double(), ByRef yb As Double, ByVal ihi As Integer, ByRef yhi As Double, _
        ByVal fac As Double, ByVal temptr As Double) As Double

        Dim j As Integer
        Dim fac1, fac2, ytry, yflu As Double
        Dim ptry(ndim - 1) As Double

        fac1 = (1.0 - fac) / ndim
        fac2 = fac1 - fac
        For j = 0 To ndim - 1
            ptry(j) = psum(j) * fac1 - p(ihi, j) * fac2
        Next
        ytry = funk(ptry, values, constraints)
        If ytry <= yb Then
            ptry.CopyTo(pb, 0)
            yb = ytry
        End If

        yflu = ytry - Fluctuation(temptr)
        If yflu < yhi Then
            y(ihi) = ytry
            yhi = yflu
            For j = 0 To ndim - 1
                psum(j) += ptry(j) - p(ihi, j)
                p(ihi, j) = ptry(j)
            Next
        End If
        Return yflu

    End Function

End Class
