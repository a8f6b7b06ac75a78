''' <summary>
''' Replaces screening with a pass-through: SetInputData copies Data element by element into a new
''' InputData, and both ScreenData overloads publish that copy as OutData with no tests, dialogs or
''' removals.
''' </summary>
Public Class DataScreeningOverride
    Inherits ME4XL.DataScreening

#Region "formerly-DataScreeningOverride"
    Sub New()
    End Sub
    Public Overrides Sub SetInputData(ByVal Data As Object, ByVal rTitles As Object, ByVal cTitles As Object)
        Dim i, j As Integer
        ReDim InputData(Data.GetUpperBound(0), Data.GetUpperBound(1))
        For i = 0 To Data.GetUpperBound(0)
            For j = 0 To Data.GetUpperBound(1)
                InputData(i, j) = Data(i, j)
            Next
        Next
        RowTitles = rTitles
        ColumnTitles = cTitles
    End Sub
    Public Overrides Sub ScreenData()
        ScreenData(enModel.None)
    End Sub
    Public Overrides Sub ScreenData(ByVal model As enModel)
        OutData = InputData
    End Sub
#End Region

End Class
