Imports System.ComponentModel
Imports System.Resources
Imports System.Windows.Forms
''' <summary>
''' Wizard step that collects the vertical axis label and an ordered, duplicate-free list of
''' factors.
''' </summary>
Public Class usrGETemplateSelVerFactors
    Inherits System.Windows.Forms.UserControl

#Region "Declarations"
    ''' <summary>
    ''' Raised with True only when both a label and at least one factor exist; otherwise it is
    ''' raised with False.
    ''' </summary>
    Public Event EnableNextButton(ByVal Enable As Boolean)
#End Region

#Region "Properties"
    ' Returns the number of vertical factors
    Public ReadOnly Property VerticalFactors() As Integer
        Get
            ' Factor order is the list box order set by Up and Down.
            Return lst_Items.Items.Count
        End Get
    End Property
#End Region

#Region "Events"
    ' This handles when the group becomes visible.
    Private Sub usrGETemplateSelVerFactors_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.VisibleChanged
        ' Rechecking on show makes Next reflect this step's data rather than whatever state the
        ' previous step left.
        If sender.Visible Then
            CheckData()
        End If
    End Sub

    ' This handles the changing of focus after the text in the textbox has been changed.  When the focus is lost,
    ' we will change the display text on the listbox based on the new label entered.
    Private Sub txt_Item_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Item.Leave
        CheckData()
        ' A label of "Industry Attractiveness" gives "Factors contributing to Industry
        ' Attractiveness:".
        lbl_ListItems.Text = "Factors contributing to " & txt_Item.Text.Trim & ":"
    End Sub

    ' This handles any changing in the text, making sure to enable the next button when some text is there.
    Private Sub txt_Item_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Item.TextChanged
        CheckData()
    End Sub

    ' This adds the text in the combo box to the list box if it is not already there
    Private Sub cmd_Add_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmd_Add.Click
        ' This handler is also reached through the Enter key without Add being enabled, so the
        ' empty and duplicate checks are repeated here. Whitespace-only text is ignored without a
        ' beep.
        If cmb_Items.Text.Trim <> String.Empty Then
            ' Checks to make sure that the entry is not already in the listbox
            If lst_Items.FindStringExact(cmb_Items.Text.Trim) = -1 Then
                ' Successful -- add the item to the listbox and clear out the combobox
                lst_Items.Items.Add(cmb_Items.Text.Trim)
                lst_Items_SelectedIndexChanged(Nothing, Nothing)
                ' Clearing the combo raises its TextChanged, which disables Add until new text is
                ' typed or picked.
                cmb_Items.Text = String.Empty
                cmb_Items.Focus()
                ' Call the check data function to verify that there is enough information in the group
                CheckData()
            Else
                ' The value is already there, so we will beep.
                Beep()
            End If
        End If
    End Sub

    ' This raises the current item up one slot in the list box.
    Private Sub cmd_Up_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmd_Up.Click
        Dim intIndex As Integer
        Dim ObjTemp As Object

        ' Exit if the index is -1, which means that there is no selection.
        If lst_Items.SelectedIndex = -1 Then Exit Sub

        ' Set the index to the current index of the selected item.  Exit the sub if the index is 0,
        ' since we will not be able to raise it up any more (nothing will be above it).
        intIndex = lst_Items.SelectedIndex
        If intIndex <= 0 Then Exit Sub

        ' Now we will place the object into a temp object so we can drop it later.  Then remove
        ' it from the list box and reinsert it in the position above its current position.  This
        ' has the effect of raising it one slot.  We keep the selection by setting it back
        ' to the lst_Items.SelectedIndex which actually causes it to re-select.
        ObjTemp = lst_Items.SelectedItem
        lst_Items.Items.RemoveAt(intIndex)
        lst_Items.Items.Insert(intIndex - 1, ObjTemp)
        ' Reselecting raises SelectedIndexChanged, which re-enables Up, Down and Delete for the
        ' item's new position, here one slot higher.
        lst_Items.SelectedIndex = intIndex - 1
    End Sub

    ' This lowers the current item down one slot in the list box.
    Private Sub cmd_Down_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmd_Down.Click
        Dim intIndex As Integer
        Dim ObjTemp As Object

        ' Exit if the index is -1, which means that there is no selection.
        If lst_Items.SelectedIndex = -1 Then Exit Sub

        ' Set the index to the current index of the selected item.  Exit the sub if it is the last item,
        ' since we will not be able to lower it any more (nothing will be below it).
        intIndex = lst_Items.SelectedIndex
        ' With three items the last index is 2, which is Count - 1, so nothing can move below it.
        If intIndex >= lst_Items.Items.Count - 1 Then Exit Sub

        ' Now we will place the object into a temp object so we can drop it later.  Then remove
        ' it from the list box and reinsert it in the position below its current position.  This
        ' has the effect of lowering it one slot.  We keep the selection by setting it back
        ' to the lst_Items.SelectedIndex which actually causes it to re-select.
        ObjTemp = lst_Items.SelectedItem
        lst_Items.Items.RemoveAt(intIndex)
        lst_Items.Items.Insert(intIndex + 1, ObjTemp)
        ' Reselecting raises SelectedIndexChanged, so the buttons follow the item; moved to the
        ' last slot, Down turns off.
        lst_Items.SelectedIndex = intIndex + 1
    End Sub

    ' Removes the currently selected item from the list box.
    Private Sub cmd_Delete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmd_Delete.Click
        ' Exit if the index is -1, which means that there is no selection.
        If lst_Items.SelectedIndex = -1 Then Exit Sub

        ' Delete the current item from the list box.  Then check for validity of the form.
        lst_Items.Items.RemoveAt(lst_Items.SelectedIndex)
        ' Deleting the last factor must disable Next again, so validity is rechecked.
        CheckData()
    End Sub

    ' This handles enabling or disabling the up, down and delete buttons if necessary.
    Private Sub lst_Items_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lst_Items.SelectedIndexChanged
        If lst_Items.SelectedIndex = -1 Then

            ' No selection -- no buttons
            cmd_Up.Enabled = False
            cmd_Down.Enabled = False
            cmd_Delete.Enabled = False
        ElseIf lst_Items.SelectedIndex = 0 Then

            ' If at the top, only enable the down button if there are more than one item
            cmd_Up.Enabled = False
            ' A one-item list is both top and bottom; this branch catches it first, so Up and Down
            ' both stay off.
            If lst_Items.Items.Count > 1 Then
                cmd_Down.Enabled = True
            Else
                cmd_Down.Enabled = False
            End If
            cmd_Delete.Enabled = True
        ElseIf lst_Items.SelectedIndex = lst_Items.Items.Count - 1 Then

            ' If at the bottom, only enable the up button if there is an item in the list
            If lst_Items.Items.Count > 0 Then
                cmd_Up.Enabled = True
            Else
                cmd_Up.Enabled = False
            End If
            cmd_Down.Enabled = False
            cmd_Delete.Enabled = True
        Else

            ' Anything in the "middle" enables all buttons.
            cmd_Up.Enabled = True
            cmd_Down.Enabled = True
            cmd_Delete.Enabled = True
        End If
    End Sub

    ' If the enter key is pressed, add the new item the list box if it does not exist there already.
    Private Sub cmb_Items_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles cmb_Items.KeyPress
        If e.KeyChar = ChrW(13) Then
            e.Handled = True
            ' The Add handler never reads sender or e, so passing Nothing is harmless. Setting
            ' Handled first keeps the combo from processing the Enter character.
            cmd_Add_Click(Nothing, Nothing)
        End If
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        ' Set the custom help file.
        HelpProvider4Me.HelpNamespace = InstallInfo.GetPath(False) & "MExl.chm"
        MyBase.OnLoad(e)
    End Sub
#End Region

#Region "Methods"
    ' This sub checks the data to see if there's enough information to enable the next button
    Public Sub CheckData()

        ' Check if the axis label length is 0, or if the listbox has zero items
        If txt_Item.Text.Trim.Length = 0 Or lst_Items.Items.Count <= 0 Then
            ' Not enough information.  Disable the next button.
            RaiseEvent EnableNextButton(False)

        ElseIf txt_Item.Text.Trim.Length > 0 And lst_Items.Items.Count > 0 Then
            ' Enough information.  Enable the next button
            RaiseEvent EnableNextButton(True)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Add is enabled only for non-empty trimmed text not yet in the list. FindStringExact ignores
    ''' case, so "high tech (c5)" counts as a duplicate of "High Tech (C5)".
    ''' </summary>
    Private Sub cmb_Items_TextChanged(sender As System.Object, e As System.EventArgs) Handles cmb_Items.TextChanged
        If cmb_Items.Text.Trim <> String.Empty Then
            ' Checks to make sure that the entry is not already in the listbox
            If lst_Items.FindStringExact(cmb_Items.Text.Trim) = -1 Then
                ' Successful -- enable the add button
                cmd_Add.Enabled = True
            Else
                ' The value is already in there.  Disable the add button
                cmd_Add.Enabled = False
            End If
        Else
            ' There's nothing in the combo
            cmd_Add.Enabled = False
        End If
    End Sub

End Class
