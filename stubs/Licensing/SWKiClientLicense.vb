' Stand-in for the licensing vendor's library (the licence classes the add-in and 006 call). It
' stands in for a licence server that always refuses: no licence file loads, no trial is created,
' loaded or valid, and activation, refresh and deactivation fail with a readable LastError.
Namespace ME4XL

    ''' <summary>What the client licence and the trial licence have in common.</summary>
    Public Interface SWKiClientLicense
        ReadOnly Property IsTrial() As Boolean
        Function IsValid() As Boolean
        ReadOnly Property EffectiveEndDate() As Date
    End Interface

    ''' <summary>The last error of a licence call.</summary>
    Public Class SWKError
        Public ReadOnly ErrorNumber As Integer
        Public ReadOnly ErrorString As String

        Public Sub New(ByVal number As Integer, ByVal text As String)
            ErrorNumber = number
            ErrorString = text
        End Sub

        Public Overrides Function ToString() As String
            Return "(" & ErrorNumber & ") " & ErrorString
        End Function
    End Class

    Public Class SWKCustomer
        Public ReadOnly CustomerID As Integer = 0
        Public ReadOnly FirstName As String = ""
        Public ReadOnly LastName As String = ""
        Public ReadOnly CompanyName As String = ""
    End Class

    Public Class SWKProduct
        Public ReadOnly ProductID As Integer = 0
        Public ReadOnly ProductName As String = ""
    End Class

    Public Class SWKProductOption
        Public ReadOnly OptionName As String = ""
    End Class

End Namespace
