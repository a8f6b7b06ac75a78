' Finds the eigenvalues and eigenvectors of a real symmetric matrix. Execute copies InData into
' the working matrix V, and Tred2 uses Householder reflections to reduce V to tridiagonal form,
' with the diagonal in d and the off-diagonal in e. Tred2 then calls tqli, which runs QL
' iterations with implicit shifts on d and e while rotating V. Afterwards d holds the eigenvalues
' in no set order, each column of V holds the matching eigenvector, and GetMinMaxEigenValue reads
' the extremes of d.
Option Strict On
Option Explicit On 
Imports System
Imports System.Windows.Forms
Public Class EigenvalueDecomposition
    ' ----------------- Finding eigenvalues of symmetric matrix -----------------------
    Public InData(,) As Double
    ''' <summary>
    ''' After Execute this is the working matrix V itself, and column k is the eigenvector for entry
    ''' k of the private array d; only the two extremes of d are public.
    ''' </summary>
    Public OutData(,) As Double
    Public MaxEigenvalue As Double, MinEigenvalue As Double
    ''' <summary>
    ''' n is the highest matrix index, not the size; Tred2 sets n and sizes d and e, and tqli then
    ''' works on the same arrays.
    ''' </summary>
    Dim n As Integer, d() As Double, e() As Double, V(,) As Double

    ''' <summary>
    ''' This leaves InData unset, so the caller must assign it before calling Execute.
    ''' </summary>
    Public Sub New()
        'Present so that you can call it.
    End Sub

    Public Sub New(ByVal Data(,) As Double)
        InData = Data
        Call Execute()
    End Sub

    Public Sub Execute()
        'Be aware that DatOut = DatIn does not work as it just handles the reference
        V = CType(InData.Clone, Double(,))
        Call Tred2()
        Call GetMinMaxEigenValue()
        OutData = V
    End Sub

    Sub Tred2()
        Dim i As Integer, j As Integer, k As Integer, l As Integer
        Dim f As Double, g As Double, h As Double, hh As Double, scl As Double

        ' A 3 by 3 input gives n = 2, so d and e get indices 0 to 2.
        n = V.GetUpperBound(1)
        ReDim e(n), d(n)
        ' Rows are reduced from last to second, and each pass uses one reflection to zero row i to
        ' the left of its subdiagonal element, which goes into e(i).
        For i = n To 1 Step -1
            l = i - 1
            h = 0.0 : scl = 0.0
            If (l > 0) Then
                For k = 0 To l
                    scl = scl + System.Math.Abs(V(i, k))
                Next k
                ' Dividing by the row's absolute sum keeps h from overflowing; a row that is
                ' already zero needs no reflection, and h stays 0.
                If (scl = 0.0) Then
                    e(i) = V(i, l)
                Else
                    For k = 0 To l
                        V(i, k) = V(i, k) / scl
                        h = h + V(i, k) * V(i, k)
                    Next k
                    f = V(i, l)
                    ' g takes the sign opposite to f so that f - g adds magnitudes instead of
                    ' cancelling.
                    If (f > 0.0) Then g = -System.Math.Sqrt(h) Else g = System.Math.Sqrt(h)
                    e(i) = scl * g : h = h - f * g
                    V(i, l) = f - g : f = 0.0
                    For j = 0 To l
                        ' The reflection vector divided by h is kept in column i for the
                        ' accumulation pass.
                        V(j, i) = V(i, j) / h : g = 0.0
                        For k = 0 To j
                            g = g + V(j, k) * V(i, k)
                        Next k
                        For k = j + 1 To l
                            g = g + V(k, j) * V(i, k)
                        Next
                        e(j) = g / h : f = f + e(j) * V(i, j)
                    Next j
                    hh = f / (h + h)
                    For j = 0 To l
                        f = V(i, j)
                        g = e(j) - hh * f
                        e(j) = g
                        For k = 0 To j
                            V(j, k) = V(j, k) - (f * e(k) + g * V(i, k))
                        Next k
                    Next j
                End If
            Else
                e(i) = V(i, l)
            End If
            ' h is stored here only as a flag: zero tells the accumulation loop that no reflection
            ' was applied for this row.
            d(i) = h
        Next i
        d(0) = 0.0 : e(0) = 0.0
        ' Multiplies the stored reflections together in V, giving the orthogonal matrix that tqli
        ' keeps rotating.
        For i = 0 To n
            l = i - 1
            If (d(i) <> 0.0) Then
                For j = 0 To l
                    g = 0.0
                    For k = 0 To l
                        g = g + V(i, k) * V(k, j)
                    Next k
                    For k = 0 To l
                        V(k, j) = V(k, j) - g * V(k, i)
                    Next k
                Next j
            End If
            ' Only now does d receive the tridiagonal diagonal, replacing the flag.
            d(i) = V(i, i) : V(i, i) = 1.0
            For j = 0 To l
                V(j, i) = 0.0
                V(i, j) = 0.0
            Next j
        Next i
        tqli()
    End Sub

    Sub tqli()
        Dim m As Integer, l As Integer, i As Integer, k As Integer
        Dim S As Double, r As Double, p As Double, g As Double, f As Double
        Dim dd As Double, c As Double, b As Double
        ' Shifts e down one place so that e(i) couples d(i) and d(i+1).
        For i = 1 To n
            e(i - 1) = e(i)
        Next i
        e(n) = 0.0
        For l = 0 To n
            Dim iter As Integer
            iter = 0
            Do
                ' An element is negligible when adding it to dd changes nothing in double
                ' precision; if no element qualifies, the loop ends with m = n.
                For m = l To n - 1
                    dd = System.Math.Abs(d(m)) + System.Math.Abs(d(m + 1))
                    If (System.Math.Abs(e(m)) + dd = dd) Then Exit For
                Next m
                ' m = l means d(l) has split off and is already an eigenvalue.
                If (m <> l) Then
                    iter = iter + 1
                    ' Returning here leaves d and V partly converged, and Execute still goes on to
                    ' GetMinMaxEigenValue.
                    If (iter = 9000) Then
                        MessageBox.Show("Too many iterations in tqli", "Marketing Engineering for Excel™", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    ' Takes its shift from the leading 2 by 2 block.
                    g = (d(l + 1) - d(l)) / (2.0 * e(l))
                    r = pythag(g, 1.0)
                    g = d(m) - d(l) + e(l) / (g + mySIGN(r, g))
                    S = 1.0
                    c = 1.0
                    p = 0.0
                    For i = m - 1 To l Step -1
                        f = S * e(i)
                        b = c * e(i)
                        r = pythag(f, g)
                        e(i + 1) = r
                        If (r = 0.0) Then
                            d(i + 1) = d(i + 1) - p
                            e(m) = 0.0
                            Exit For
                        End If
                        S = f / r
                        c = g / r
                        g = d(i + 1) - p
                        r = (d(i) - g) * S + 2.0 * c * b
                        p = S * r
                        d(i + 1) = g + p
                        g = c * r - b
                        ' Applies each rotation to columns i and i+1 of V so that the eigenvectors
                        ' follow d.
                        For k = 0 To n
                            f = V(k, i + 1)
                            V(k, i + 1) = S * V(k, i) + c * f
                            V(k, i) = c * V(k, i) - S * f
                        Next k
                    Next i
                    ' An early Exit For leaves i at l or above, while a completed loop leaves i =
                    ' l - 1, so this test catches the r = 0 split and restarts without the final
                    ' update.
                    If ((r = 0.0) And (i >= l)) Then Continue Do
                    d(l) = d(l) - p
                    e(l) = g
                    e(m) = 0.0
                End If
            Loop While (m <> l)
        Next l
    End Sub

    Private Function pythag(ByVal a As Double, ByVal b As Double) As Double
        pythag = System.Math.Sqrt(a * a + b * b)
    End Function

    ''' <summary>
    ''' Gives the size of a with the sign of b, e.g. mySIGN(3, -0.5) = -3; b = 0 counts as positive.
    ''' </summary>
    Private Function mySIGN(ByVal a As Double, ByVal b As Double) As Double
        If (b >= 0.0) Then mySIGN = System.Math.Abs(a) Else mySIGN = -System.Math.Abs(a)
    End Function

    ''' <summary>
    ''' min and max start at the first eigenvalue.
    ''' The scan covers every element of d.
    ''' </summary>
    Private Sub GetMinMaxEigenValue()
        Dim i, j As Integer
        Dim max, min As Double
        max = d(0) : min = d(0)
        For i = 0 To d.GetUpperBound(0)
            If (d(i) < min) Then min = d(i)
            If (d(i) > max) Then max = d(i)
        Next
        ' The scan is needed because tqli does not sort d.
        MinEigenvalue = min
        MaxEigenvalue = max
    End Sub

End Class
