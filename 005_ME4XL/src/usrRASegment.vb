''' <summary>
''' A user control with four numeric inputs that forwards each input's changes through one event,
''' ChangeValueForAll, carrying the new value and the enColumn member that names which input
''' changed, so a single handler can tell the four apart. The value is passed on unchanged and typed
''' as Double. ValueChanged also fires when Value is set from code, so programmatic updates raise
''' the event too. On load, the help provider is pointed at the help file in the path returned by
''' InstallInfo.GetPath(False).
''' </summary>
Public Class usrRASegment
    Private Sub usrRASegment_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        HelpProvider4Me.HelpNamespace = InstallInfo.GetPath(False) + "MExl.chm"
    End Sub

    Public Enum enColumn
        CurrentEffort
        CurrentOutcome
        CostPerEffort
        MarginPerOutcome
    End Enum

    Public Event ChangeValueForAll(ByVal val As Double, ByVal col As enColumn)

    Private Sub numCurrentEffort_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numCurrentEffort.ValueChanged
        RaiseEvent ChangeValueForAll(numCurrentEffort.Value, enColumn.CurrentEffort)
    End Sub

    Private Sub numCurrentOutcome_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numCurrentOutcome.ValueChanged
        RaiseEvent ChangeValueForAll(numCurrentOutcome.Value, enColumn.CurrentOutcome)
    End Sub

    Private Sub numCostPerEffort_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numCostPerEffort.ValueChanged
        RaiseEvent ChangeValueForAll(numCostPerEffort.Value, enColumn.CostPerEffort)
    End Sub

    Private Sub numGrossMarginPerOutcome_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numGrossMarginPerOutcome.ValueChanged
        RaiseEvent ChangeValueForAll(numGrossMarginPerOutcome.Value, enColumn.MarginPerOutcome)
    End Sub
End Class
