' Stand-in for the licensing vendor's library: the client (purchased) licence. It stands in for a
' licence server that always refuses: the licence file never loads, and activation, refresh and
' deactivation fail, each leaving a readable LastError. Nothing here makes or checks a key.
Imports System.IO

Namespace ME4XL

    Public Class SWKClientLicense
        Implements SWKiClientLicense

        Public Const ErrFileNotFound As Integer = 1
        Public Const ErrNotVerified As Integer = 2
        Public Const ErrRefused As Integer = 3

        Private ReadOnly m_licFile As String
        Private m_lastError As New SWKError(0, "")
        Private m_customer As New SWKCustomer
        Private m_product As New SWKProduct
        Private m_productOption As New SWKProductOption

        ''' <summary>Chosen tool set; kept in memory only, as no licence file is ever written.</summary>
        Public Property UserDefinedNumber1() As Integer = 0
        ''' <summary>Name (e-mail) given with an activation.</summary>
        Public Property InstallationName() As String = ""

        Public Sub New(ByVal licFile As String)
            m_licFile = licFile
        End Sub

        ''' <summary>Refuses: a missing file is reported as such, any other as not verifiable.</summary>
        Public Function LoadFile() As Boolean
            If Not File.Exists(m_licFile) Then
                m_lastError = New SWKError(ErrFileNotFound, "The license file " & m_licFile & " was not found.")
            Else
                m_lastError = New SWKError(ErrNotVerified, "The license file " & m_licFile & " could not be verified by the license server.")
            End If
            Return False
        End Function

        ''' <summary>Nothing is ever loaded, so no licence is valid.</summary>
        Public Function IsValid() As Boolean Implements SWKiClientLicense.IsValid
            Return False
        End Function

        Public ReadOnly Property IsTrial() As Boolean Implements SWKiClientLicense.IsTrial
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property EffectiveStartDate() As Date
            Get
                Return Date.MinValue
            End Get
        End Property

        Public ReadOnly Property EffectiveEndDate() As Date Implements SWKiClientLicense.EffectiveEndDate
            Get
                Return Date.MinValue
            End Get
        End Property

        Public ReadOnly Property SignatureDate() As Date
            Get
                Return Date.MinValue
            End Get
        End Property

        Public ReadOnly Property LicenseID() As Integer
            Get
                Return 0
            End Get
        End Property

        ''' <summary>Activations used so far: none.</summary>
        Public ReadOnly Property UserDefinedNumber4() As Integer
            Get
                Return 0
            End Get
        End Property

        Public ReadOnly Property Customer() As SWKCustomer
            Get
                Return m_customer
            End Get
        End Property

        Public ReadOnly Property Product() As SWKProduct
            Get
                Return m_product
            End Get
        End Property

        Public ReadOnly Property ProductOption() As SWKProductOption
            Get
                Return m_productOption
            End Get
        End Property

        Public ReadOnly Property LastError() As SWKError
            Get
                Return m_lastError
            End Get
        End Property

        Public Function ActivateOnline(ByVal licenseId As Integer, ByVal password As String) As Boolean
            m_lastError = New SWKError(ErrRefused, "The license server refused to activate license ID " & licenseId & ".")
            Return False
        End Function

        Public Function ActivateManually(ByVal licenseId As Integer, ByVal activationCode As String) As Boolean
            m_lastError = New SWKError(ErrRefused, "The license server refused the activation code for license ID " & licenseId & ".")
            Return False
        End Function

        Public Function RefreshLicense() As Boolean
            m_lastError = New SWKError(ErrRefused, "The license server refused to refresh the license.")
            Return False
        End Function

        Public Function DeactivateOnline() As Boolean
            m_lastError = New SWKError(ErrRefused, "The license server refused to deactivate the license.")
            Return False
        End Function

    End Class

End Namespace
