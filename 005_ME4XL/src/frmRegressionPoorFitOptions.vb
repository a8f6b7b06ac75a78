''' <summary>
''' What MultipleRegression does when a column's imputation regression fits worse than asked.
''' </summary>
Public Enum enPoorFitOptions
    [Continue]
    AbortWithNoOutput
    AbortWithOutputSoFar
    ReTry
End Enum

''' <summary>
''' Asked by MultipleRegression.FillMissingValues when the R squared of a column's regression is
''' below the threshold. PoorFitFor is the message; PoorFitOption is the choice made.
''' </summary>
Public Class frmRegressionPoorFitOptions

    Public Property PoorFitFor() As String
        Get
            Return lblPoorFit.Text
        End Get
        Set(ByVal value As String)
            lblPoorFit.Text = value
        End Set
    End Property

    Public ReadOnly Property PoorFitOption() As enPoorFitOptions
        Get
            If rbAbortNoOutput.Checked Then Return enPoorFitOptions.AbortWithNoOutput
            If rbAbortOutputSoFar.Checked Then Return enPoorFitOptions.AbortWithOutputSoFar
            If rbRetry.Checked Then Return enPoorFitOptions.ReTry
            Return enPoorFitOptions.Continue
        End Get
    End Property

End Class
