' Maintains an ordered list of distinct, trimmed text segments that a caller reads back through
' SegmentList. Segments come from the text box through the Add button or the Enter key, and can be
' moved up or down one place or removed. Each add or delete runs CheckData, so OK is enabled only
' while at least one segment exists. The selection handler and the text-change handler keep the
' move, delete and Add buttons in step with the current selection and text.
Option Explicit On
Option Strict On
Public Class frmCLVInteractiveTemplate


    ''' <summary>
    ''' Returns the list box's item collection typed as Object, so callers must cast it to read the
    ''' segments in display order.
    ''' </summary>
    Public ReadOnly Property SegmentList() As Object
        Get
            Return lst_Segments.Items
        End Get
    End Property

    Private Sub frmCLVInteractiveTemplate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        HelpProvider4Me.HelpNamespace = InstallInfo.GetPath(False) & "MExl.chm"
    End Sub

    Private Sub cmd_Add_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_Add.Click
        ' Blank or whitespace-only input is ignored silently. Both the duplicate check and the
        ' stored value use the trimmed text, so " a " and "a" count as the same segment.
        If txt_Segment.Text.Trim = String.Empty Then
            Exit Sub
        End If
        ' Check if this phrase is already in list
        If lst_Segments.FindStringExact(txt_Segment.Text.Trim) = ListBox.NoMatches Then
            lst_Segments.Items.Add(txt_Segment.Text.Trim)
            ' The selected item may no longer be last, so refresh the up/down/delete buttons.
            lst_Alternatives_SelectedIndexChanged(Nothing, Nothing)
            txt_Segment.Text = String.Empty
            txt_Segment.Focus()
            CheckData()
        Else
            ' A duplicate only beeps, and its text stays in the box so it can be edited.
            Beep()
        End If
    End Sub

    Private Sub cmd_Up_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_Up.Click
        ' Moves the selected segment up one in the list
        Dim intSelected As Integer
        Dim strPhrase As Object

        If lst_Segments.SelectedIndex = -1 Then
            Exit Sub
        End If
        intSelected = lst_Segments.SelectedIndex
        ' Index 0 is already at the top. The move removes the item, reinserts it, then reselects
        ' it, and the reselection fires the selection handler that refreshes the buttons.
        If intSelected <= 0 Then
            Exit Sub
        End If
        strPhrase = lst_Segments.SelectedItem
        lst_Segments.Items.RemoveAt(intSelected)
        lst_Segments.Items.Insert(intSelected - 1, strPhrase)
        lst_Segments.SelectedIndex = intSelected - 1
    End Sub

    Private Sub cmd_Down_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_Down.Click
        ' Moves the selected segment down one in the list
        Dim intSelected As Integer
        Dim strPhrase As Object

        If lst_Segments.SelectedIndex = -1 Then
            Exit Sub
        End If
        intSelected = lst_Segments.SelectedIndex
        ' For example, with 3 items the last index is 2, so selecting index 2 exits, while index 1
        ' is removed and reinserted at 2.
        If intSelected >= lst_Segments.Items.Count - 1 Then
            Exit Sub
        End If
        strPhrase = lst_Segments.SelectedItem
        lst_Segments.Items.RemoveAt(intSelected)
        lst_Segments.Items.Insert(intSelected + 1, strPhrase)
        lst_Segments.SelectedIndex = intSelected + 1
    End Sub

    Private Sub cmd_Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_Delete.Click
        If lst_Segments.SelectedIndex = -1 Then
            Exit Sub
        End If
        lst_Segments.Items.RemoveAt(lst_Segments.SelectedIndex)
        CheckData()
    End Sub

    Private Sub txt_Segment_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Segment.KeyPress
        ' if user hits enter, add phrase to list
        If e.KeyChar = Chr(13) Then
            ' Setting Handled stops the Enter character from reaching the text box.
            e.Handled = True
            ' The sender and event arguments are passed as Nothing because cmd_Add_Click uses
            ' neither.
            cmd_Add_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub txt_Segment_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Segment.Leave
        CheckData()
    End Sub

    ''' <summary>
    ''' Enables up, down and delete according to where the selection sits. cmd_Add_Click also calls
    ''' it directly, with null arguments.
    ''' </summary>
    Private Sub lst_Alternatives_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lst_Segments.SelectedIndexChanged
        If lst_Segments.SelectedIndex = -1 Then
            ' no selected item, disable up/down/delete
            cmd_Up.Enabled = False
            cmd_Down.Enabled = False
            cmd_Delete.Enabled = False
        ElseIf lst_Segments.SelectedIndex = 0 Then
            ' first item
            cmd_Up.Enabled = False
            ' A single item at index 0 is both first and last, so neither move is possible.
            If lst_Segments.Items.Count > 1 Then
                cmd_Down.Enabled = True
            Else
                cmd_Down.Enabled = False
            End If
            cmd_Delete.Enabled = True
        ElseIf lst_Segments.SelectedIndex = lst_Segments.Items.Count - 1 Then
            ' last item
            If lst_Segments.Items.Count > 0 Then
                cmd_Up.Enabled = True
            Else
                cmd_Up.Enabled = False
            End If
            cmd_Down.Enabled = False
            cmd_Delete.Enabled = True
        Else
            ' item in middle of list
            cmd_Up.Enabled = True
            cmd_Down.Enabled = True
            cmd_Delete.Enabled = True
        End If
    End Sub

    Public Sub CheckData()
        ' Enable OK Button if there is at least one segment
        If lst_Segments.Items.Count <= 0 Then
            cmd_OK.Enabled = False
        ElseIf lst_Segments.Items.Count > 0 Then
            cmd_OK.Enabled = True
        End If
    End Sub

    Private Sub txt_Segment_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Segment.TextChanged
        ' anytime text in txt_Segment changes, check that ADD button is enabled
        If txt_Segment.Text.Trim <> String.Empty Then
            If lst_Segments.FindStringExact(txt_Segment.Text.Trim) = ListBox.NoMatches Then
                cmd_Add.Enabled = True
            Else
                cmd_Add.Enabled = False
            End If
        Else
            cmd_Add.Enabled = False
        End If
    End Sub


End Class
