''' <summary>
''' Dialog that records the relative-or-absolute choice for effort and for outcome as a 0 or 1 code
''' through its radio-button handlers, and hands these codes to the caller through read-only
''' properties together with the segment count held by the num_Segments control; on load it points
''' its help provider at the help file in the install folder.
''' </summary>
Public Class frmReAllocSimpleTemplate
    ''' <summary>
    ''' 0 means relative and 1 means absolute, as in usrRAOptions. Starting at 0 matches the
    ''' relative buttons being checked by default in the designer.
    ''' </summary>
    Private iEffort As Integer = 0
    ''' <summary>
    ''' Uses the same 0 and 1 codes as iEffort, set by the outcome buttons.
    ''' </summary>
    Private iOutcome As Integer = 0

    ''' <summary>
    ''' Setting a value outside 2 to 30 throws, because the NumericUpDown rejects it.
    ''' </summary>
    Public Property Segments() As Integer
        Get
            ' The control's Decimal Value is narrowed to Integer on return, so any fraction is
            ' rounded to a whole number.
            Return num_Segments.Value
        End Get
        Set(ByVal Value As Integer)
            num_Segments.Value = Value
        End Set
    End Property
    Public ReadOnly Property Effort() As Integer
        Get
            Return iEffort
        End Get
    End Property
    Public ReadOnly Property Outcome() As Integer
        Get
            Return iOutcome
        End Get
    End Property

    Private Sub rbRelativeEffort_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbRelativeEffort.CheckedChanged
        ' CheckedChanged fires for both buttons of a pair, so only the newly checked one writes
        ' its code.
        If rbRelativeEffort.Checked Then
            iEffort = 0
        End If
    End Sub
    Private Sub rbAbsoluteEffort_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbAbsoluteEffort.CheckedChanged
        If rbAbsoluteEffort.Checked Then
            iEffort = 1
        End If
    End Sub
    Private Sub rbRelativeOutcome_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbRelativeOutcome.CheckedChanged
        If rbRelativeOutcome.Checked Then
            iOutcome = 0
        End If
    End Sub
    Private Sub rbAbsoluteOutcome_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbAbsoluteOutcome.CheckedChanged
        If rbAbsoluteOutcome.Checked Then
            iOutcome = 1
        End If
    End Sub

    Private Sub frmReAllocSimpleTemplate_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim objInstallInfo As ME4XL.InstallInfo
        objInstallInfo = New InstallInfo
        HelpProvider4Me.HelpNamespace = objInstallInfo.GetPath(False) & "MExl.chm"
    End Sub
End Class
