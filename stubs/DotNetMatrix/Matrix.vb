' Stands in for the outside matrix library DotNetMatrix: only the members MultipleRegression.vb
' calls (New Matrix(Double(,)), Transpose, Multiply, Inverse, Array, ColumnPackedCopy, RowDimension;
' New GeneralMatrix(Double(), rows).Determinant). A singular matrix throws "Matrix is singular.",
' the wording MissingValues looks for.
Public Class Matrix
    Private ReadOnly _a(,) As Double

    Public Sub New(ByVal A(,) As Double)
        _a = A
    End Sub

    Public ReadOnly Property RowDimension() As Integer
        Get
            Return _a.GetLength(0)
        End Get
    End Property

    Public ReadOnly Property ColumnDimension() As Integer
        Get
            Return _a.GetLength(1)
        End Get
    End Property

    Public ReadOnly Property Array() As Double(,)
        Get
            Return _a
        End Get
    End Property

    Public ReadOnly Property ColumnPackedCopy() As Double()
        Get
            Dim m As Integer = RowDimension, n As Integer = ColumnDimension
            Dim vals(m * n - 1) As Double
            For i As Integer = 0 To m - 1
                For j As Integer = 0 To n - 1
                    vals(i + j * m) = _a(i, j)
                Next
            Next
            Return vals
        End Get
    End Property

    Public Function Transpose() As Matrix
        Dim t(ColumnDimension - 1, RowDimension - 1) As Double
        For i As Integer = 0 To RowDimension - 1
            For j As Integer = 0 To ColumnDimension - 1
                t(j, i) = _a(i, j)
            Next
        Next
        Return New Matrix(t)
    End Function

    Public Function Multiply(ByVal B As Matrix) As Matrix
        If B.RowDimension <> ColumnDimension Then
            Throw New ArgumentException("Matrix inner dimensions must agree.")
        End If
        Dim c(RowDimension - 1, B.ColumnDimension - 1) As Double
        For i As Integer = 0 To RowDimension - 1
            For j As Integer = 0 To B.ColumnDimension - 1
                Dim s As Double = 0
                For k As Integer = 0 To ColumnDimension - 1
                    s += _a(i, k) * B._a(k, j)
                Next
                c(i, j) = s
            Next
        Next
        Return New Matrix(c)
    End Function

    ''' <summary>
    ''' Inverse of a square matrix by Gauss-Jordan elimination with partial pivoting.
    ''' </summary>
    Public Function Inverse() As Matrix
        Dim n As Integer = RowDimension
        ' A non-square matrix throws here, whereas DotNetMatrix's Inverse solves against the
        ' identity and returns a least-squares pseudo-inverse for a non-square matrix.
        If ColumnDimension <> n Then Throw New ArgumentException("Matrix must be square.")
        Dim w(n - 1, 2 * n - 1) As Double
        For i As Integer = 0 To n - 1
            For j As Integer = 0 To n - 1
                w(i, j) = _a(i, j)
            Next
            w(i, n + i) = 1
        Next
        For c As Integer = 0 To n - 1
            Dim p As Integer = c
            For r As Integer = c + 1 To n - 1
                If Math.Abs(w(r, c)) > Math.Abs(w(p, c)) Then p = r
            Next
            If w(p, c) = 0 Then Throw New Exception("Matrix is singular.")
            If p <> c Then
                For j As Integer = 0 To 2 * n - 1
                    Dim t As Double = w(c, j) : w(c, j) = w(p, j) : w(p, j) = t
                Next
            End If
            Dim d As Double = w(c, c)
            For j As Integer = 0 To 2 * n - 1
                w(c, j) /= d
            Next
            For r As Integer = 0 To n - 1
                If r <> c AndAlso w(r, c) <> 0 Then
                    Dim f As Double = w(r, c)
                    For j As Integer = 0 To 2 * n - 1
                        w(r, j) -= f * w(c, j)
                    Next
                End If
            Next
        Next
        Dim inv(n - 1, n - 1) As Double
        For i As Integer = 0 To n - 1
            For j As Integer = 0 To n - 1
                inv(i, j) = w(i, n + j)
            Next
        Next
        Return New Matrix(inv)
    End Function
End Class

Public Class GeneralMatrix
    Private ReadOnly _a(,) As Double

    ''' <summary>
    ''' Builds an m-row matrix from a one-dimensional array packed by columns.
    ''' </summary>
    Public Sub New(ByVal vals() As Double, ByVal m As Integer)
        Dim n As Integer = If(m <> 0, vals.Length \ m, 0)
        If m * n <> vals.Length Then Throw New ArgumentException("Array length must be a multiple of m.")
        ReDim _a(m - 1, n - 1)
        For i As Integer = 0 To m - 1
            For j As Integer = 0 To n - 1
                _a(i, j) = vals(i + j * m)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Determinant by LU decomposition with partial pivoting; exactly 0 when a pivot is 0.
    ''' </summary>
    Public Function Determinant() As Double
        Dim n As Integer = _a.GetLength(0)
        If _a.GetLength(1) <> n Then Throw New ArgumentException("Matrix must be square.")
        Dim lu(,) As Double = CType(_a.Clone(), Double(,))
        Dim det As Double = 1
        For c As Integer = 0 To n - 1
            Dim p As Integer = c
            For r As Integer = c + 1 To n - 1
                If Math.Abs(lu(r, c)) > Math.Abs(lu(p, c)) Then p = r
            Next
            If lu(p, c) = 0 Then Return 0
            If p <> c Then
                For j As Integer = 0 To n - 1
                    Dim t As Double = lu(c, j) : lu(c, j) = lu(p, j) : lu(p, j) = t
                Next
                det = -det
            End If
            det *= lu(c, c)
            For r As Integer = c + 1 To n - 1
                Dim f As Double = lu(r, c) / lu(c, c)
                For j As Integer = c To n - 1
                    lu(r, j) -= f * lu(c, j)
                Next
            Next
        Next
        Return det
    End Function
End Class
