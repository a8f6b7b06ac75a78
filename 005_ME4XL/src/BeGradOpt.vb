' Modified Gradient Optimization.  Fairly simple algorithm that uses a matrix to compute a simple gradient
' and recompute beta coefficients.


''' <summary>
''' Minimises objFunc by forward-difference gradient descent with an adaptive step.
''' </summary>
Public Class BeGradOpt

    Delegate Function ObjFunc(ByRef params As Double(), ByRef values As Double(,), ByRef constraints As Double(,)) As Double

    Sub optimize(ByRef objFunc As ObjFunc, _
        ByRef values As Double(,), _
        ByRef constraints As Double(,), _
        ByVal mpts As Integer, ByRef p As Double(), ByRef y As Double, ByRef pb As Double(), ByRef yb As Double, _
         ByRef iter As Integer, ByVal ftol As Double, _
        ByVal fstepInit As Double, ByVal fstepMult As Double, ByVal fGradStep As Double)
        ' mpts = vector size (dimension of p)
        ' p = starting point
        ' ftol = tolerance 
        ' fstepInit = initial step
        ' fstepMult = step multiplier
        ' fGradStep = gradient approximation step
        ' values = GM values for the sample
        ' constraints = GM values for the competitor constraints
        ' objfunc = delegate function for the objfunc.  Sign convention should be such that the optimum minimizes the function.

        Dim ndim, j, i As Integer
        Dim pt(), dg(), yt, fstep As Double
        ndim = mpts - 1

        ReDim pt(ndim)
        ReDim dg(ndim)
        Dim y2(ndim) As Double

        fstep = fstepInit
        yt = objFunc(p, values, constraints)
        ' pb must hold at least mpts entries. y keeps the starting value and yb the best found.
        p.CopyTo(pb, 0)
        y = yt
        yb = yt

        Do While (iter > 0)
            Dim ynew As Double

            'Compute gradient 
            For i = 0 To ndim
                pt(i) = pb(i)
            Next

            yt = objFunc(pt, values, constraints)
            For i = 0 To ndim
                pt(i) += fGradStep
                y2(i) = objFunc(pt, values, constraints)
                pt(i) -= fGradStep
                dg(i) = (y2(i) - yt) / fGradStep
            Next

            ' Compute new set of values, respecting finite size of coefs.
            For i = 0 To ndim
                ' A step that would take a coefficient to zero or below halves it instead: pt 1
                ' with a step of 3 gives 0.5, not -2.
                If pt(i) > (fstep * dg(i)) Then
                    pt(i) -= fstep * dg(i)
                Else
                    pt(i) = pt(i) / 2
                End If
            Next

            ' Evaluate
            ynew = objFunc(pt, values, constraints)

            ' A worse result leaves pb unchanged and halves the step. The search ends once the
            ' step drops below ftol.
            If ynew > yt Then
                fstep = fstep / 2
                If (fstep < ftol) Then
                    Exit Sub
                End If
            Else
                fstep = fstep * fstepMult
                For i = 0 To ndim
                    pb(i) = pt(i)
                    yb = ynew

                Next

            End If
            ' iter is ByRef, so the caller sees how many iterations were left.
            iter = iter - 1

        Loop

    End Sub


End Class
