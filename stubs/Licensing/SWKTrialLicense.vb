' Stand-in for the licensing vendor's library: the trial licence. It stands in for a licence server
' that always refuses: no trial file loads, no trial (fresh or expired) is created, and none is
' valid. No file is written.
Namespace ME4XL

    Public Class SWKTrialLicense
        Implements SWKiClientLicense

        Private ReadOnly m_trialFile As String

        Public Sub New(ByVal licFile As String, ByVal trialFile As String)
            m_trialFile = trialFile
        End Sub

        Public Function LoadFile() As Boolean
            Trace.WriteLine("SWKTrial:  trial file " & m_trialFile & " was not loaded (refused).")
            Return False
        End Function

        Public Function CreateFreshTrial() As Boolean
            Trace.WriteLine("SWKTrial:  no trial created at " & m_trialFile & " (refused).")
            Return False
        End Function

        Public Function CreateExpiredTrial() As Boolean
            Trace.WriteLine("SWKTrial:  no expired trial created at " & m_trialFile & " (refused).")
            Return False
        End Function

        Public Function IsValid() As Boolean Implements SWKiClientLicense.IsValid
            Return False
        End Function

        Public ReadOnly Property IsTrial() As Boolean Implements SWKiClientLicense.IsTrial
            Get
                Return True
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

    End Class

End Namespace
