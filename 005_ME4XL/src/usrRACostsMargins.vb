''' <summary>
''' A Windows Forms user control that builds one usrRASegment row per segment chosen on the parent
''' options form and exposes each row's current effort, current outcome, cost per effort and gross
''' margin per outcome by segment index. ReadSettings reads the unit names and segment list through
''' myParent, disposes any earlier rows and stacks new ones in scrPanel; OnLoad calls it outside
''' design mode, so myParent must be assigned before the control loads. Four check boxes each lock
''' one column: while checked, rows 1 onward copy row 0's value and are disabled. Whenever a row
''' raises ChangeValueForAll, the matching column is resynced from row 0 in the same way.
''' </summary>
Public Class usrRACostsMargins
    Dim iLimit As Integer = 10
    Dim iSegments As Integer
    Dim iTop As Integer = 78
    Dim iheight As Integer = 20
    ''' <summary>
    ''' Horizontal offset given to every segment row; ReadSettings stacks the rows vertically, 24
    ''' pixels apart.
    ''' </summary>
    Dim iLeft As Integer = 10
    ''' <summary>
    ''' Must be set before OnLoad runs, because ReadSettings reads SelectOptions and SelectSegments
    ''' from this form.
    ''' </summary>
    Public myParent As frmReAllocInteractiveTemplateOptions
    ''' <summary>
    ''' One row per segment, in the same order as SegmentList; it is Nothing until ReadSettings
    ''' first runs.
    ''' </summary>
    Dim segmentArray() As usrRASegment
    ''' <summary>
    ''' Default property, so the control can be indexed directly: for example, ctl(2) returns row
    ''' 2's current effort as a Double. The guard rejects only an empty array (an upper bound of -1
    ''' when there are no segments); an index out of range still raises the array's own exception.
    ''' </summary>
    Default ReadOnly Property currentEffort(ByVal SegmentIndex As Integer) As Double
        Get
            If segmentArray.GetUpperBound(0) >= 0 Then
                Return CType(segmentArray(SegmentIndex).numCurrentEffort.Value, Double)
            Else
                Throw New Exception("FRCM0100:  No array available")
            End If
        End Get
    End Property
    ''' <summary>
    ''' No As clause, so the result is typed Object rather than Double; the same is true of
    ''' CostPerEffort and MarginPerOutcome below.
    ''' </summary>
    ReadOnly Property CurrentOutcome(ByVal SegmentIndex As Integer)
        Get
            If segmentArray.GetUpperBound(0) >= 0 Then
                Return segmentArray(SegmentIndex).numCurrentOutcome.Value
            Else
                Throw New Exception("FRCM0200:  No array available")
            End If
        End Get
    End Property
    ReadOnly Property CostPerEffort(ByVal SegmentIndex As Integer)
        Get
            If segmentArray.GetUpperBound(0) >= 0 Then
                Return segmentArray(SegmentIndex).numCostPerEffort.Value
            Else
                Throw New Exception("FRCM0300:  No array available")
            End If
        End Get
    End Property
    ReadOnly Property MarginPerOutcome(ByVal SegmentIndex As Integer)
        Get
            If segmentArray.GetUpperBound(0) >= 0 Then
                Return segmentArray(SegmentIndex).numGrossMarginPerOutcome.Value
            Else
                Throw New Exception("FRCM0400:  No array available")
            End If
        End Get
    End Property
    Public Event EnableNextButton(ByVal Enable As Boolean)
    Dim m_parentForm As frmReAllocInteractiveTemplateOptions
    ''' <summary>
    ''' Can be called more than once: the old rows are unhooked and disposed before new ones are
    ''' built, so a stale row can no longer raise ChangeValueForAll into this control.
    ''' </summary>
    Public Sub ReadSettings()
        m_parentForm = myParent
        lblCurrentEffort.Text = "Current " & m_parentForm.SelectOptions.txtEffortUnit.Text
        lblCurrentOutcome.Text = "Current " & m_parentForm.SelectOptions.txtOutcomeUnit.Text
        lblCostPerEffort.Text = "Cost per " & m_parentForm.SelectOptions.txtEffortUnit.Text
        lblMarginPerOutcome.Text = "Gross Margin per " & m_parentForm.SelectOptions.txtOutcomeUnit.Text
        ' Every loop in this class runs to iSegments - 1, so this count must match the array
        ' length that ReDim sets below.
        iSegments = m_parentForm.SelectSegments.SegmentList.count

        If segmentArray IsNot Nothing Then
            For Each oldRow As usrRASegment In segmentArray
                If oldRow IsNot Nothing Then
                    RemoveHandler oldRow.ChangeValueForAll, AddressOf segmentArray_ChangeValueForAll
                    oldRow.Dispose()
                End If
            Next
        End If

        ' With zero segments this gives ReDim segmentArray(-1), an empty array, which the index
        ' properties then reject.
        ReDim segmentArray(iSegments - 1)
        ' Clears the panel so the disposed rows are not left in its control collection before the
        ' new rows are added.
        scrPanel.Controls.Clear()

        For i As Integer = 0 To iSegments - 1
            segmentArray(i) = New usrRASegment
            ' Rows are stacked 24 pixels apart, for example the fourth row (i = 3) sits at Top 72.
            segmentArray(i).Top = (i * 24)
            segmentArray(i).Left = iLeft
            segmentArray(i).Visible = True
            segmentArray(i).lblSegmentName.Text = m_parentForm.SelectSegments.SegmentList(i)
            AddHandler segmentArray(i).ChangeValueForAll, AddressOf segmentArray_ChangeValueForAll
            scrPanel.Controls.Add(segmentArray(i))
        Next
    End Sub


    ''' <summary>
    ''' Skipped at design time, where there is no parent form to read settings from.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        If Not Me.DesignMode Then
            ReadSettings()
        End If
    End Sub

    ''' <summary>
    ''' Checking the box copies row 0's effort into every other row and disables those rows, so only
    ''' row 0 can be edited; unchecking re-enables them but keeps the copied values. The loops start
    ''' at 1, so with fewer than two segments they do nothing.
    ''' </summary>
    Private Sub chkCurrentEffort_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCurrentEffort.CheckedChanged
        If chkCurrentEffort.Checked = True Then
            For i As Integer = 1 To iSegments - 1
                segmentArray(i).numCurrentEffort.Value = segmentArray(0).numCurrentEffort.Value
                segmentArray(i).numCurrentEffort.Enabled = False
            Next
        Else
            For i As Integer = 1 To iSegments - 1
                segmentArray(i).numCurrentEffort.Enabled = True
            Next

        End If
    End Sub

    ''' <summary>
    ''' Same lock-and-copy pattern as the effort check box, applied to the current outcome column.
    ''' </summary>
    Private Sub chkCurrentOutcome_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCurrentOutcome.CheckedChanged
        If chkCurrentOutcome.Checked = True Then
            For i As Integer = 1 To iSegments - 1
                segmentArray(i).numCurrentOutcome.Value = segmentArray(0).numCurrentOutcome.Value
                segmentArray(i).numCurrentOutcome.Enabled = False
            Next
        Else
            For i As Integer = 1 To iSegments - 1
                segmentArray(i).numCurrentOutcome.Enabled = True
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same lock-and-copy pattern, applied to the cost per effort column.
    ''' </summary>
    Private Sub chkCostPerEffort_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCostPerEffort.CheckedChanged
        If chkCostPerEffort.Checked = True Then
            For i As Integer = 1 To iSegments - 1
                segmentArray(i).numCostPerEffort.Value = segmentArray(0).numCostPerEffort.Value
                segmentArray(i).numCostPerEffort.Enabled = False
            Next
        Else
            For i As Integer = 1 To iSegments - 1
                segmentArray(i).numCostPerEffort.Enabled = True
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same lock-and-copy pattern, applied to the gross margin per outcome column.
    ''' </summary>
    Private Sub chkMarginsPerOutcome_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMarginsPerOutcome.CheckedChanged
        If chkMarginsPerOutcome.Checked = True Then
            For i As Integer = 1 To iSegments - 1
                segmentArray(i).numGrossMarginPerOutcome.Value = segmentArray(0).numGrossMarginPerOutcome.Value
                segmentArray(i).numGrossMarginPerOutcome.Enabled = False
            Next
        Else
            For i As Integer = 1 To iSegments - 1
                segmentArray(i).numGrossMarginPerOutcome.Enabled = True
            Next
        End If
    End Sub
    ''' <summary>
    ''' Handles ChangeValueForAll from any row. The val argument and the raising row are ignored,
    ''' and the named column is always resynced from row 0 with the same logic as its check box
    ''' handler, so an edit to row 0 reaches the other rows while that column is locked.
    ''' </summary>
    Private Sub segmentArray_ChangeValueForAll(ByVal val As Double, ByVal col As ME4XL.usrRASegment.enColumn)
        Select Case col
            Case usrRASegment.enColumn.CurrentEffort
                If chkCurrentEffort.Checked = True Then
                    For i As Integer = 1 To iSegments - 1
                        segmentArray(i).numCurrentEffort.Value = segmentArray(0).numCurrentEffort.Value
                        segmentArray(i).numCurrentEffort.Enabled = False
                    Next
                Else
                    For i As Integer = 1 To iSegments - 1
                        segmentArray(i).numCurrentEffort.Enabled = True
                    Next

                End If
            Case usrRASegment.enColumn.CurrentOutcome
                If chkCurrentOutcome.Checked = True Then
                    For i As Integer = 1 To iSegments - 1
                        segmentArray(i).numCurrentOutcome.Value = segmentArray(0).numCurrentOutcome.Value
                        segmentArray(i).numCurrentOutcome.Enabled = False
                    Next
                Else
                    For i As Integer = 1 To iSegments - 1
                        segmentArray(i).numCurrentOutcome.Enabled = True
                    Next
                End If
            Case usrRASegment.enColumn.CostPerEffort
                If chkCostPerEffort.Checked = True Then
                    For i As Integer = 1 To iSegments - 1
                        segmentArray(i).numCostPerEffort.Value = segmentArray(0).numCostPerEffort.Value
                        segmentArray(i).numCostPerEffort.Enabled = False
                    Next
                Else
                    For i As Integer = 1 To iSegments - 1
                        segmentArray(i).numCostPerEffort.Enabled = True
                    Next
                End If
            Case usrRASegment.enColumn.MarginPerOutcome
                If chkMarginsPerOutcome.Checked = True Then
                    For i As Integer = 1 To iSegments - 1
                        segmentArray(i).numGrossMarginPerOutcome.Value = segmentArray(0).numGrossMarginPerOutcome.Value
                        segmentArray(i).numGrossMarginPerOutcome.Enabled = False
                    Next
                Else
                    For i As Integer = 1 To iSegments - 1
                        segmentArray(i).numGrossMarginPerOutcome.Enabled = True
                    Next
                End If
        End Select
    End Sub

    Private Sub lblMarginPerOutcome_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblMarginPerOutcome.Click

    End Sub

End Class
