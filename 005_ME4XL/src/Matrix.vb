''' <summary>
''' A dense matrix of Doubles held in a zero-based two-dimensional array. DataScreening and
''' MissingValues use it for the transpose-times-data product and to show data.
''' </summary>
Public Class Matrix
    Private _data(,) As Double

    ''' <summary>
    ''' Keeps a reference to the array; no copy is made.
    ''' </summary>
    Public Sub New(ByVal data(,) As Double)
        _data = data
    End Sub

    Public ReadOnly Property Array() As Double(,)
        Get
            Return _data
        End Get
    End Property

    Public ReadOnly Property RowCount() As Integer
        Get
            Return _data.GetLength(0)
        End Get
    End Property

    Public ReadOnly Property ColumnCount() As Integer
        Get
            Return _data.GetLength(1)
        End Get
    End Property

    Public Function Transpose() As Matrix
        Dim t(ColumnCount - 1, RowCount - 1) As Double
        For i As Integer = 0 To RowCount - 1
            For j As Integer = 0 To ColumnCount - 1
                t(j, i) = _data(i, j)
            Next j
        Next i
        Return New Matrix(t)
    End Function

    ''' <summary>
    ''' Returns Me * B. Throws when the inner dimensions differ.
    ''' </summary>
    Public Function Multiply(ByVal B As Matrix) As Matrix
        If B.RowCount <> ColumnCount Then
            Throw New ArgumentException("Matrix inner dimensions must agree.")
        End If
        Dim c(RowCount - 1, B.ColumnCount - 1) As Double
        Dim s As Double
        For i As Integer = 0 To RowCount - 1
            For j As Integer = 0 To B.ColumnCount - 1
                s = 0
                For k As Integer = 0 To ColumnCount - 1
                    s += _data(i, k) * B.Array(k, j)
                Next k
                c(i, j) = s
            Next j
        Next i
        Return New Matrix(c)
    End Function

    ''' <summary>
    ''' One line per row, the values separated by tabs.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim sb As New System.Text.StringBuilder
        For i As Integer = 0 To RowCount - 1
            For j As Integer = 0 To ColumnCount - 1
                If j > 0 Then sb.Append(vbTab)
                sb.Append(_data(i, j).ToString())
            Next j
            sb.Append(vbCrLf)
        Next i
        Return sb.ToString()
    End Function
End Class

''' <summary>
''' LU decomposition with partial pivoting (Doolittle) of a square matrix, P*A = L*U. The
''' determinant is the product of U's diagonal times the sign of the row permutation.
''' </summary>
Public Class LUDecomposition
    Private LU(,) As Double
    Private n As Integer
    Private pivsign As Integer

    Public Sub New(ByVal A As Matrix)
        If A.RowCount <> A.ColumnCount Then
            Throw New ArgumentException("Matrix must be square.")
        End If
        n = A.RowCount
        LU = CType(A.Array.Clone(), Double(,))
        pivsign = 1
        Dim p As Integer, t As Double
        For k As Integer = 0 To n - 1
            ' Largest remaining entry of column k becomes the pivot.
            p = k
            For i As Integer = k + 1 To n - 1
                If Math.Abs(LU(i, k)) > Math.Abs(LU(p, k)) Then p = i
            Next i
            If p <> k Then
                For j As Integer = 0 To n - 1
                    t = LU(p, j) : LU(p, j) = LU(k, j) : LU(k, j) = t
                Next j
                pivsign = -pivsign
            End If
            If LU(k, k) <> 0 Then
                For i As Integer = k + 1 To n - 1
                    LU(i, k) /= LU(k, k)
                    For j As Integer = k + 1 To n - 1
                        LU(i, j) -= LU(i, k) * LU(k, j)
                    Next j
                Next i
            End If
        Next k
    End Sub

    Public ReadOnly Property Determinant() As Double
        Get
            Dim d As Double = pivsign
            For j As Integer = 0 To n - 1
                d *= LU(j, j)
            Next j
            Return d
        End Get
    End Property
End Class
