' Stand-in for the licensing vendor's older library (SKCLNET: the licence-file object LFile, the
' pp_* calls on licence files and the SK_* calls to the vendor's web service). It stands in for a
' licence server that always refuses: no licence file opens, every file reads as expired with no
' days left, no trigger code is made or accepted and every web call fails.
Namespace ME4XL.SKCLNET

    ''' <summary>A licence file that never opened: expired, no days left, nothing stored.</summary>
    Public Class LFile
        Private m_expireDateHard As String = ""
        Private m_expireDateSoft As String = ""

        Public Function IsExpired() As Boolean
            Return True
        End Function

        Public Function IsDemo() As Boolean
            Return False
        End Function

        Public Function DaysLeft() As Integer
            Return 0
        End Function

        Public ReadOnly Property IsClockTurnedBack() As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>The file is not open, so reads give 0 and writes are dropped.</summary>
        Public Function GetUserNumber(ByVal n As Integer) As Integer
            Return 0
        End Function

        Public Sub SetUserNumber(ByVal n As Integer, ByVal value As Integer)
        End Sub

        Public Function GetUserString(ByVal n As Integer) As String
            Return ""
        End Function

        Public Sub SetUserString(ByVal n As Integer, ByVal value As String)
        End Sub

        Public Function GetUserDate(ByVal n As Integer) As Date
            Return Date.MinValue
        End Function

        Public Sub ReOpen()
            Trace.WriteLine("SKCLNET:  license file not reopened (refused).")
        End Sub

        Public Property ExpireDateHard() As String
            Get
                Return m_expireDateHard
            End Get
            Set(ByVal value As String)
                m_expireDateHard = value
            End Set
        End Property

        Public Property ExpireDateSoft() As String
            Get
                Return m_expireDateSoft
            End Get
            Set(ByVal value As String)
                m_expireDateSoft = value
            End Set
        End Property
    End Class

    ''' <summary>The pp_* licence-file calls. Each returns 0 (failure; 1 is success) and opens nothing.</summary>
    Public Module PPP_Definitions
        Public lfhandle As Integer

        Public Function pp_cenum() As Integer
            Return 0
        End Function

        Public Function pp_compno(ByVal flags As Integer, ByVal drive As String, ByVal reserved As String) As Integer
            Return 0
        End Function

        Public Function pp_tcode(ByVal trigCode As Integer, ByVal cenum As Integer, ByVal compno As Integer, ByVal seed As Integer) As Integer
            Return 0
        End Function

        Public Function pp_lfopen(ByVal fileName As String, ByVal flags As Integer, ByVal lfType As Integer, ByVal password As String, ByRef handle As Integer) As Integer
            handle = 0
            Return 0
        End Function

        Public Function pp_upddate(ByVal handle As Integer, ByVal flag As Integer) As Integer
            Return 0
        End Function

        Public Function pp_eztrig1ex(ByVal handle As Integer, ByVal trigCode As Integer, ByVal value As Integer, ByVal flags As Integer, ByVal cenum As Integer, ByVal compno As Integer, ByVal seed As Integer, ByVal regkey As Integer, ByVal reserved1 As Integer, ByVal reserved2 As Integer) As Integer
            Return 0
        End Function

        Public Function pp_lfclose(ByVal handle As Integer) As Integer
            Return 0
        End Function

        Public Function pp_copyadd(ByVal handle As Integer, ByVal flags As Integer, ByVal value As Integer) As Integer
            Return 0
        End Function
    End Module

    ''' <summary>The SK_* calls to the vendor's web service. Each fails with ErrNoServer.</summary>
    Public Module SWK_AutoCL_Declares
        Public Const ErrNoServer As Integer = 2

        Public Function SK_GetTCData(ByVal server As String, ByVal proxy As String, ByVal page As String, ByVal licenseId As String, ByVal password As String, ByVal cenum As Integer, ByVal compno As Integer, ByRef trigCode As Integer, ByRef value As Integer, ByVal flags As Integer) As Integer
            trigCode = 0
            value = 0
            Return ErrNoServer
        End Function

        Public Function SK_GetLicenseStatus(ByVal server As String, ByVal proxy As String, ByVal page As String, ByVal licenseId As Integer, ByRef licStatus As String, ByRef resetDays As String, ByVal flags As Integer, ByVal reserved As Integer) As Integer
            licStatus = ""
            resetDays = ""
            Return ErrNoServer
        End Function

        Public Function SK_GetErrorStr(ByVal code As Integer, ByRef errorString As String) As Integer
            If code = ErrNoServer Then
                errorString = "The license server refused the connection."
            Else
                errorString = "License server error " & code & "."
            End If
            Return 0
        End Function
    End Module

End Namespace
