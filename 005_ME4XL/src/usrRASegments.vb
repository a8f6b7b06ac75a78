''' <summary>
''' allows the user to enter a list of segments.
''' </summary>
Public Class usrRASegments

    Public Event EnableNextButton(ByVal Enable As Boolean)

    ''' <summary>
    ''' The Next button is enabled only when the list holds at least two segments, so zero or one
    ''' segment disables it. Adding or deleting a segment calls this, so the button follows the
    ''' count.
    ''' </summary>
    Public Sub CheckData()
        If lstSegments.Items.Count <= 1 Then
            RaiseEvent EnableNextButton(False)
            Exit Sub
        End If
        If lstSegments.Items.Count > 1 Then RaiseEvent EnableNextButton(True)
    End Sub

    ''' <summary>
    ''' Returns the live Items collection rather than a copy, typed as Object, so callers see later
    ''' edits and must cast it before use.
    ''' </summary>
    Public ReadOnly Property SegmentList() As Object
        Get
            Return lstSegments.Items
        End Get
    End Property

    ''' <summary>
    ''' A single item is both first and last, but the index-0 branch catches it first, so only
    ''' Delete is enabled. For example, with 3 items and index 2 selected, Up and Delete are enabled
    ''' and Down is disabled.
    ''' </summary>
    Private Sub lstSegments_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles lstSegments.SelectedIndexChanged
        If lstSegments.SelectedIndex = -1 Then
            btnUp.Enabled = False
            btnDown.Enabled = False
            btnDelete.Enabled = False
        ElseIf lstSegments.SelectedIndex = 0 Then
            btnUp.Enabled = False
            If lstSegments.Items.Count > 1 Then
                btnDown.Enabled = True
            Else
                btnDown.Enabled = False
            End If
            btnDelete.Enabled = True
        ElseIf lstSegments.SelectedIndex = lstSegments.Items.Count - 1 Then
            If lstSegments.Items.Count > 0 Then
                btnUp.Enabled = True
            Else
                btnUp.Enabled = False
            End If
            btnDown.Enabled = False
            btnDelete.Enabled = True
        Else
            btnUp.Enabled = True
            btnDown.Enabled = True
            btnDelete.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Moves the selection up by removing it and reinserting it one place earlier. Reselecting the
    ''' item at its new index refreshes the button states. For example, index 2 of 4 moves to index
    ''' 1.
    ''' </summary>
    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click
        If lstSegments.SelectedIndex = -1 Then Exit Sub

        Dim intItemNum As Integer
        Dim objToRemove As Object

        intItemNum = lstSegments.SelectedIndex

        ' The first item has nowhere to move up to.
        If intItemNum <= 0 Then Exit Sub
        objToRemove = lstSegments.SelectedItem
        lstSegments.Items.RemoveAt(intItemNum)
        lstSegments.Items.Insert(intItemNum - 1, objToRemove)
        lstSegments.SelectedIndex = intItemNum - 1
    End Sub

    Private Sub btnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDown.Click
        If lstSegments.SelectedIndex = -1 Then Exit Sub

        Dim intItemNum As Integer
        Dim objToRemove As Object

        intItemNum = lstSegments.SelectedIndex

        ' The last item has nowhere to move down to.
        If intItemNum >= lstSegments.Items.Count - 1 Then Exit Sub
        objToRemove = lstSegments.SelectedItem
        lstSegments.Items.RemoveAt(intItemNum)
        lstSegments.Items.Insert(intItemNum + 1, objToRemove)
        lstSegments.SelectedIndex = intItemNum + 1
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        If lstSegments.SelectedIndex = -1 Then Exit Sub

        lstSegments.Items.RemoveAt(lstSegments.SelectedIndex)

        ' The count may have dropped below two, so the Next button state is checked again.
        CheckData()

    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click

        Dim intIndexOfNewSegmentAlreadyinList As Integer

        ' Input that is blank or only whitespace is ignored, and the text is trimmed before it is
        ' compared and stored.
        If txtSegment.Text.Trim <> String.Empty Then
            ' FindStringExact ignores case, so "North" and "north" count as the same segment. A
            ' duplicate is rejected with a beep.
            intIndexOfNewSegmentAlreadyinList = lstSegments.FindStringExact(txtSegment.Text.Trim)
            If intIndexOfNewSegmentAlreadyinList = -1 Then
                lstSegments.Items.Add(txtSegment.Text.Trim)
                ' Adding an item leaves the selection unchanged, so the button states are
                ' refreshed here. For example, a selected item that was last can now move down.
                lstSegments_SelectedIndexChanged(Nothing, Nothing)
                ' Clearing the text raises TextChanged, which disables Add until new text is
                ' typed.
                txtSegment.Text = String.Empty
                txtSegment.Focus()
                CheckData()
            Else
                Beep()
            End If
        End If

    End Sub

    Private Sub txtSegment_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
    Handles txtSegment.KeyPress
        ' Enter acts as the Add button. Marking the key handled stops the text box from processing
        ' it further.
        If e.KeyChar = ControlChars.Cr Then
            e.Handled = True
            btnAdd_Click(Nothing, Nothing)
        End If

    End Sub

    Private Sub txtSegment_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSegment.TextChanged
        Dim intIndexOfNewSegmentAlreadyinList As Integer

        ' Add is enabled under the same rule btnAdd_Click applies: the trimmed text is non-empty
        ' and not already in the list.
        If txtSegment.Text.Trim <> String.Empty Then
            intIndexOfNewSegmentAlreadyinList = lstSegments.FindStringExact(txtSegment.Text.Trim)
            If intIndexOfNewSegmentAlreadyinList = -1 Then btnAdd.Enabled = True Else btnAdd.Enabled = False
        Else
            btnAdd.Enabled = False
        End If

    End Sub

End Class
