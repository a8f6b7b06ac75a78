' Lets the user name an item in txt_Item and build an ordered list of distinct factor names in
' lst_Items, typed or picked in cmb_Items. Factors are added by button or the Enter key, and they
' are reordered or removed with the up, down and delete buttons. Those three buttons are enabled
' by lst_Items_SelectedIndexChanged according to where the selection sits. Every change to the
' item text or the list count goes through CheckData, which raises EnableNextButton(True) only
' when both the item text and the list are non-empty. HorizontalFactors exposes the current list
' count.
Imports PLUSMSghrd

Public Class usrGETemplateSelHorFactors
     Event EnableNextButton(ByVal Enable As Boolean)

     ReadOnly Property HorizontalFactors() As Integer
          Get
               Return lst_Items.Items.Count
          End Get
     End Property

     Private Sub cmd_Add_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_Add.Click
          ' Text is trimmed before it is checked and stored, so "  Cost " is added as "Cost".
          ' FindStringExact ignores case, so "cost" is rejected as a duplicate of "Cost" and gets
          ' a beep instead.
          If cmb_Items.Text.Trim <> String.Empty Then
               'add only if is not already in list
               If lst_Items.FindStringExact(cmb_Items.Text.Trim) = -1 Then
                    lst_Items.Items.Add(cmb_Items.Text.Trim)
                    ' The new item is not selected, so this only refreshes the move and delete
                    ' buttons for the current selection, whose neighbours may have changed.
                    lst_Items_SelectedIndexChanged(Nothing, Nothing)
                    cmb_Items.Text = String.Empty
                    cmb_Items.Focus()

                    CheckData()
               Else
                    Beep()
               End If
          End If
     End Sub

     Private Sub cmd_Up_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_Up.Click
          Dim iSelIndex As Integer
          Dim oTempObject As Object

          ' With nothing selected there is nothing to move.
          If lst_Items.SelectedIndex = -1 Then Exit Sub

          iSelIndex = lst_Items.SelectedIndex
          'no need to move if already the first element
          If iSelIndex <= 0 Then Exit Sub

          ' Move by removing and reinserting. For example, with A,B,C and C at index 2, the list
          ' becomes A,C,B and index 1 is reselected. Reselecting raises SelectedIndexChanged,
          ' which resets the buttons for the new position.
          oTempObject = lst_Items.SelectedItem
          lst_Items.Items.RemoveAt(iSelIndex)
          lst_Items.Items.Insert(iSelIndex - 1, oTempObject)
          lst_Items.SelectedIndex = iSelIndex - 1
     End Sub

     Private Sub cmd_Down_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_Down.Click
          Dim iSelIndex As Integer
          Dim oTempObject As Object

          If lst_Items.SelectedIndex = -1 Then Exit Sub

          iSelIndex = lst_Items.SelectedIndex
          'no need to move if already the last element
          If iSelIndex >= lst_Items.Items.Count - 1 Then Exit Sub

          oTempObject = lst_Items.SelectedItem
          lst_Items.Items.RemoveAt(iSelIndex)
          lst_Items.Items.Insert(iSelIndex + 1, oTempObject)
          lst_Items.SelectedIndex = iSelIndex + 1
     End Sub

     Private Sub cmd_Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_Delete.Click
          If lst_Items.SelectedIndex = -1 Then Exit Sub
          lst_Items.Items.RemoveAt(lst_Items.SelectedIndex)

          CheckData()
     End Sub

     Private Sub cmb_Items_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmb_Items.KeyPress
          ' Enter adds the typed text just as the Add button does. Marking the key handled keeps
          ' the combo box from processing it further.
          If e.KeyChar = ChrW(Keys.Return) Then
               e.Handled = True

               cmd_Add_Click(Nothing, Nothing)
          End If
     End Sub

     Private Sub cmb_Items_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmb_Items.TextChanged
          ' This keeps the Add button consistent with cmd_Add_Click's rules: the trimmed text must
          ' be non-empty and not already in the list, ignoring case.
          If cmb_Items.Text.Trim <> String.Empty Then
               'enable the add button if is not already in list
               If lst_Items.FindStringExact(cmb_Items.Text.Trim) = -1 Then
                    cmd_Add.Enabled = True
               Else
                    cmd_Add.Enabled = False
               End If
          Else
               cmd_Add.Enabled = False
          End If
     End Sub

     Private Sub lst_Items_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lst_Items.SelectedIndexChanged
          If lst_Items.SelectedIndex = -1 Then
               'no item is selected
               cmd_Up.Enabled = False
               cmd_Down.Enabled = False
               cmd_Delete.Enabled = False
          Else
               ' With a single item, index 0 is both first and last. The first branch catches it,
               ' so only Delete is enabled.
               If lst_Items.SelectedIndex = 0 Then
                    'first item selected
                    cmd_Up.Enabled = False
                    'enable down only if there are at least 2 items
                    If lst_Items.Items.Count > 1 Then
                         cmd_Down.Enabled = True
                    Else
                         cmd_Down.Enabled = False
                    End If
                    cmd_Delete.Enabled = True
               ElseIf lst_Items.SelectedIndex = lst_Items.Items.Count - 1 Then
                    'last item selected
                    If lst_Items.Items.Count > 0 Then
                         cmd_Up.Enabled = True
                    Else
                         cmd_Up.Enabled = False
                    End If
                    cmd_Down.Enabled = False
                    cmd_Delete.Enabled = True
               Else
                    'middle one is selected
                    cmd_Up.Enabled = True
                    cmd_Down.Enabled = True
                    cmd_Delete.Enabled = True
               End If
          End If
     End Sub

     Public Sub CheckData()
          ' Both the trimmed item text and at least one factor are required before the next step
          ' is allowed.
          If txt_Item.Text.Trim.Length = 0 Or lst_Items.Items.Count <= 0 Then
               RaiseEvent EnableNextButton(False)
          ElseIf txt_Item.Text.Trim.Length > 0 And lst_Items.Items.Count > 0 Then
               RaiseEvent EnableNextButton(True)
          End If
     End Sub

     Private Sub txt_Item_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Item.TextChanged
          CheckData()
     End Sub

     Private Sub txt_Item_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Item.Leave
          CheckData()
          ' The label echoes the trimmed item text. For example, "Sales" gives "Factors
          ' contributing to Sales:".
          lbl_ListItems.Text = "Factors contributing to " & txt_Item.Text.Trim & ":"
     End Sub

     Private Sub usrGETemplateSelHorFactors_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
          ' CheckData re-runs each time the control becomes visible, so listeners get the current
          ' state after the control has been hidden.
          If sender.Visible Then
               CheckData()
          End If
     End Sub

     Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)

          ' The help file path is set before the base OnLoad raises Load, so Load handlers already
          ' see it.
          HelpProvider4Me.HelpNamespace = InstallInfo.GetPath(False) & "MExl.chm"
          MyBase.OnLoad(e)
     End Sub
End Class
