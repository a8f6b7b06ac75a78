' Implements a wizard page where the user picks either one set or multiple named alternatives, and
' keeps those alternatives in an ordered list without duplicates. Add, Up, Down and Delete edit
' the list box in place. Every change to the selection recomputes which buttons are enabled.
' Whenever the mode, the item count or the page's visibility changes, CheckData raises
' EnableNextButton so the host wizard can enable or disable its Next or Finish button.
Imports System.Windows.Forms
Imports System.ComponentModel

Partial Public Class usrMNLTemplateAlternatives
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Returns the list box's live Items collection, typed as Object, so callers read the
    ''' alternatives in their current on-screen order.
    ''' </summary>
    Public ReadOnly Property AlternativeList() As Object
        Get
            Return Me.lst_Alternatives.Items
        End Get
    End Property

    Public Event EnableNextButton(ByVal Enable As Boolean)

    Private Sub cmd_Add_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_Add.Click
        If txt_NewAlt.Text.Trim <> String.Empty Then
            ' FindStringExact ignores case, so with "Plan A" already listed, typing " plan a "
            ' trims to a match and only beeps.
            If lst_Alternatives.FindStringExact(txt_NewAlt.Text.Trim) = -1 Then
                lst_Alternatives.Items.Add(txt_NewAlt.Text.Trim)
                ' Adding an item does not change the selection, so the handler is called directly
                ' to refresh the buttons. For example, a selected last item gains a successor,
                ' which makes Down usable.
                lst_Alternatives_SelectedIndexChanged(Nothing, Nothing)
                Me.txt_NewAlt.Text = String.Empty
                txt_NewAlt.Focus()
                CheckData()
            Else
                Beep()
            End If
        End If
    End Sub

    Private Sub cmd_Up_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_Up.Click
        If Me.lst_Alternatives.SelectedIndex = -1 Then Exit Sub
        Dim Index As Integer = Me.lst_Alternatives.SelectedIndex
        If Index <= 0 Then Exit Sub
        Dim obj As Object = Me.lst_Alternatives.SelectedItem
        ' The move is a remove followed by an insert one slot earlier, so an item at index 2 ends
        ' up at 1. Reselecting it fires SelectedIndexChanged, which updates the buttons.
        Me.lst_Alternatives.Items.RemoveAt(Index)
        Me.lst_Alternatives.Items.Insert(Index - 1, obj)
        Me.lst_Alternatives.SelectedIndex = Index - 1
    End Sub

    Private Sub cmd_Down_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_Down.Click
        If Me.lst_Alternatives.SelectedIndex = -1 Then Exit Sub
        Dim Index As Integer = Me.lst_Alternatives.SelectedIndex
        If Index >= Me.lst_Alternatives.Items.Count - 1 Then Exit Sub
        Dim obj As Object = Me.lst_Alternatives.SelectedItem
        Me.lst_Alternatives.Items.RemoveAt(Index)
        Me.lst_Alternatives.Items.Insert(Index + 1, obj)
        Me.lst_Alternatives.SelectedIndex = Index + 1
    End Sub

    Private Sub cmd_Delete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_Delete.Click
        If Me.lst_Alternatives.SelectedIndex = -1 Then Exit Sub
        ' Removing an item can drop the count below two, so CheckData must run again.
        Me.lst_Alternatives.Items.RemoveAt(Me.lst_Alternatives.SelectedIndex)
        CheckData()
    End Sub

    Private Sub txt_NewAlt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_NewAlt.KeyPress
        If e.KeyChar = Chr(Keys.Enter) Then
            ' Marking the key as handled stops the Enter keystroke from reaching the text box, and
            ' Enter then reuses the Add path.
            e.Handled = True
            Me.cmd_Add_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' In one-set mode Next is always allowed. In multiple-set mode at least two alternatives are
    ''' required: with a count of 1 the event sends False, and with 2 it sends True. If neither
    ''' option is checked, no event is raised.
    ''' </summary>
    Public Sub CheckData()

        'ckecks if data are ready so that next button can be activated
        'or the Wizard finished
        'if false the next/finish button will be disabled

        If Me.rd_OneSet.Checked = True Then
            RaiseEvent EnableNextButton(True)
        ElseIf Me.rd_MultipleSet.Checked = True Then
            If Me.lst_Alternatives.Items.Count <= 1 Then
                RaiseEvent EnableNextButton(False)
            ElseIf Me.lst_Alternatives.Items.Count > 1 Then
                RaiseEvent EnableNextButton(True)
            End If
        End If

    End Sub

    Private Sub usrMNLTempateAlternatives_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' The sender is read late-bound, and the check runs each time the page is shown so that
        ' Next matches the current state.
        If sender.Visible = True Then
            CheckData()
        End If
    End Sub

    Private Sub lst_Alternatives_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lst_Alternatives.SelectedIndexChanged

        If Me.lst_Alternatives.SelectedIndex = -1 Then
            Me.cmd_Up.Enabled = False
            Me.cmd_Down.Enabled = False
            Me.cmd_Delete.Enabled = False
        ElseIf Me.lst_Alternatives.SelectedIndex = 0 Then
            Me.cmd_Up.Enabled = False
            If Me.lst_Alternatives.Items.Count > 1 Then
                Me.cmd_Down.Enabled = True
            Else
                Me.cmd_Down.Enabled = False
            End If
            Me.cmd_Delete.Enabled = True
        ElseIf Me.lst_Alternatives.SelectedIndex = Me.lst_Alternatives.Items.Count - 1 Then
            If Me.lst_Alternatives.Items.Count > 0 Then
                Me.cmd_Up.Enabled = True
            Else
                Me.cmd_Up.Enabled = False
            End If
            Me.cmd_Down.Enabled = False
            Me.cmd_Delete.Enabled = True
        Else
            Me.cmd_Up.Enabled = True
            Me.cmd_Down.Enabled = True
            Me.cmd_Delete.Enabled = True
        End If

    End Sub

    Private Sub rd_OneSet_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rd_OneSet.CheckedChanged
        ' The group is usable only in multiple-set mode. Switching options fires CheckedChanged on
        ' both radio buttons.
        Me.grp_Alternatives.Enabled = False
        CheckData()
    End Sub

    Private Sub rd_MultipleSet_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rd_MultipleSet.CheckedChanged
        Me.grp_Alternatives.Enabled = True
        CheckData()
    End Sub


    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)

        ' The help file path is the folder from InstallInfo.GetPath(False) followed by the file
        ' name. It is set before the base OnLoad raises Load.
        Me.HelpProvider4Me.HelpNamespace = InstallInfo.GetPath(False) & "MExl.chm"
        MyBase.OnLoad(e)

    End Sub

End Class
