''' <summary>
''' A user control that gathers a unit name for effort and for outcome, and whether each is measured
''' relatively (code 0) or absolutely (code 1). Editing either unit box calls CheckData, which
''' raises EnableNextButton with True only when both boxes hold text, and also relabels that
''' measure's radio buttons to show the unit. The radio handlers store the chosen codes, which the
''' host reads with the trimmed unit text through the read-only properties.
''' </summary>
Public Class usrRAOptions
    Public Event EnableNextButton(ByVal Enable As Boolean)
    ''' <summary>
    ''' Holds 0 (relative) until the absolute effort button is checked.
    ''' </summary>
    Private iEffort As Integer = 0
    Private iOutcome As Integer = 0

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
    Public ReadOnly Property EffortUnit() As String
        Get
            Return Me.txtEffortUnit.Text.Trim
        End Get
    End Property
    Public ReadOnly Property OutcomeUnit() As String
        Get
            Return Me.txtOutcomeUnit.Text.Trim
        End Get
    End Property
    Public Sub CheckData()
        ' Example: effort "hours" with an empty outcome box raises False; the event fires on every
        ' edit, not only when the state flips.
        If txtEffortUnit.Text <> "" And txtOutcomeUnit.Text <> "" Then
            RaiseEvent EnableNextButton(True)
        Else
            RaiseEvent EnableNextButton(False)
        End If
    End Sub

    Private Sub txtEffortUnit_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEffortUnit.TextChanged
        CheckData()

        ' Units of 1 to 11 characters are shown in the labels, so "hours" gives "Relative Measure
        ' (% of current hours)"; empty or longer units fall back to the generic labels.
        If txtEffortUnit.Text <> "" AndAlso txtEffortUnit.Text.Length < 12 Then
            rbRelativeEffort.Text = "Relative Measure (% of current " & txtEffortUnit.Text & ")"
            rbAbsoluteEffort.Text = "Absolute Measure (" & txtEffortUnit.Text & ")"
        Else
            rbRelativeEffort.Text = "Relative Measure (%)"
            rbAbsoluteEffort.Text = "Absolute Measure"
        End If
    End Sub

    Private Sub txtOutcomeUnit_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtOutcomeUnit.TextChanged
        CheckData()

        If txtOutcomeUnit.Text <> "" AndAlso txtOutcomeUnit.Text.Length < 12 Then
            rbRelativeOutcome.Text = "Relative Measure (% of current " & txtOutcomeUnit.Text & ")"
            rbAbsoluteOutcome.Text = "Absolute Measure (" & txtOutcomeUnit.Text & ")"
        Else
            rbRelativeOutcome.Text = "Relative Measure (%)"
            rbAbsoluteOutcome.Text = "Absolute Measure"
        End If

    End Sub

    ''' <summary>
    ''' CheckedChanged fires for both the newly checked and the newly cleared button, so only the
    ''' checked one writes the code.
    ''' </summary>
    Private Sub rbRelativeEffort_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbRelativeEffort.CheckedChanged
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

    Private Sub usrRAOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtEffortUnit.Focus()
    End Sub
End Class
