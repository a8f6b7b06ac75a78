Partial Public Class Cluster

    Private Enum enClustData
        Segmentation = 1
        Discrimination = 2
    End Enum

    Public Structure MessageStruct
        Public HWnd As IntPtr
        Public Msg As Windows.Forms.Message
        Public WParam As IntPtr
        Public LParam As IntPtr
        Public Time As Integer
        Public P As Drawing.Point
    End Structure

    ''' <summary>
    ''' Caller must size variance to at least cols + 1 elements; it is filled in place, not resized.
    ''' </summary>
    Public Sub FindVariance(ByRef variance() As Double, ByRef dataDS As ME4XL.DataScreening, ByVal cols As Integer, ByVal rows As Integer)
        Dim col As Integer
        Dim row As Integer
        Dim total() As Double
        Dim totalsq() As Double

        ReDim total(cols)
        ReDim totalsq(cols)

        For col = 0 To cols
            total(col) = 0.0#
            totalsq(col) = 0.0#
        Next col
        For row = 0 To rows
            For col = 0 To cols
                total(col) += dataDS.OutData(row, col)
                totalsq(col) += dataDS.OutData(row, col) * dataDS.OutData(row, col)
            Next col
        Next row
        For col = 0 To cols
            ' rows is the last row index, so rows + 1 values were summed. Example: total 6, totalsq
            ' 14, rows 2 gives (14 - 36/3) / 2 = 1. With rows = 0 the Double division by zero yields
            ' NaN or Infinity, not an exception.
            variance(col) = (totalsq(col) - total(col) * total(col) / (rows + 1)) / rows
        Next
    End Sub


End Class
