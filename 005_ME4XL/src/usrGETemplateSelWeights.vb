''' <summary>
''' A user control for choosing between one weight set and several named weight sets. The names are
''' kept in a list box: they are added from a combo box by the Add button or the Enter key, and they
''' can be moved up, moved down or deleted. The enabled state of each button follows the combo text
''' and the list selection. After each change that affects whether the choice is complete, CheckData
''' raises EnableNextButton. Weights reports 1 in single mode and the list count otherwise.
''' </summary>
Public Class usrGETemplateSelWeights

    Event EnableNextButton(ByVal Enable As Boolean)

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' In multiple mode this is the list count, which can be 0; CheckData raises False for that
    ''' case.
    ''' </summary>
    Public ReadOnly Property Weights() As Integer
        Get
            If rd_OneSet.Checked Then
                Return 1
            Else
                Return lst_Items.Items.Count
            End If
        End Get
    End Property

    Private Sub rd_OneSet_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rd_OneSet.CheckedChanged
        ' The list items are kept while the group is disabled, so they count again if multiple
        ' mode is chosen later.
        grp_WeightSets.Enabled = False
        CheckData()
    End Sub

    Private Sub rd_MultipleSet_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rd_MultipleSet.CheckedChanged
        grp_WeightSets.Enabled = True
        CheckData()
    End Sub

    Private Sub cmd_Add_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_Add.Click
        If cmb_Items.Text.Trim <> String.Empty Then
            ' FindStringExact ignores case, so "Alpha" is refused when "alpha" is already listed,
            ' and the control beeps instead.
            If lst_Items.FindStringExact(cmb_Items.Text.Trim) = -1 Then
                lst_Items.Items.Add(cmb_Items.Text.Trim)
                ' Adding an item does not change SelectedIndex, so the button states are refreshed
                ' by hand. For example, with one item selected at index 0, adding a second item
                ' enables Down.
                lst_Items_SelectedIndexChanged(Nothing, Nothing)
                ' Clearing the text fires TextChanged, which disables Add again.
                cmb_Items.Text = String.Empty
                cmb_Items.Focus()
                CheckData()
            Else
                Beep()
            End If
        End If
    End Sub

    Private Sub cmd_Up_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_Up.Click
        Dim i As Integer
        Dim Temp As Object

        If lst_Items.SelectedIndex <> -1 Then
            i = lst_Items.SelectedIndex
            If i > 0 Then
                ' The item is moved by removing it and reinserting it one slot higher. Setting
                ' SelectedIndex keeps it selected and refreshes the buttons, so an item at index 2
                ' ends up selected at index 1.
                Temp = lst_Items.SelectedItem
                lst_Items.Items.RemoveAt(i)
                lst_Items.Items.Insert((i - 1), Temp)
                lst_Items.SelectedIndex = i - 1
            End If
        End If
    End Sub


    Private Sub cmd_Down_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_Down.Click
        Dim i As Integer
        Dim Temp As Object

        If lst_Items.SelectedIndex <> -1 Then
            i = lst_Items.SelectedIndex
            ' This stops the last item from being moved past the end of the list.
            If i < lst_Items.Items.Count - 1 Then
                Temp = lst_Items.SelectedItem
                lst_Items.Items.RemoveAt(i)
                lst_Items.Items.Insert((i + 1), Temp)
                lst_Items.SelectedIndex = i + 1
            End If
        End If
    End Sub

    Private Sub cmd_Delete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_Delete.Click
        If lst_Items.SelectedIndex <> -1 Then
            lst_Items.Items.RemoveAt(lst_Items.SelectedIndex)
            CheckData()
        End If
    End Sub

    Private Sub cmb_Items_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmb_Items.KeyPress
        If e.KeyChar = Chr(Keys.Enter) Then
            ' Marking the key handled keeps Enter from further default processing in the combo
            ' box.
            e.Handled = True
            cmd_Add_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub cmb_Items_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmb_Items.TextChanged
        ' This uses the same test as cmd_Add_Click: Add is enabled only for nonblank text that is
        ' not already in the list.
        If cmb_Items.Text.Trim <> String.Empty Then
            If lst_Items.FindStringExact(cmb_Items.Text.Trim) = -1 Then
                cmd_Add.Enabled = True
            Else
                cmd_Add.Enabled = False
            End If
        Else
            cmd_Add.Enabled = False
        End If
    End Sub

    Private Sub lst_Items_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lst_Items.SelectedIndexChanged
        If lst_Items.SelectedIndex = -1 Then
            cmd_Up.Enabled = False
            cmd_Down.Enabled = False
            cmd_Delete.Enabled = False
        ElseIf lst_Items.SelectedIndex = 0 Then
            cmd_Up.Enabled = False
            If lst_Items.Items.Count > 1 Then
                cmd_Down.Enabled = True
            Else
                cmd_Down.Enabled = False
            End If
            cmd_Delete.Enabled = True
        ElseIf lst_Items.SelectedIndex = lst_Items.Items.Count - 1 Then     'Last element
            If lst_Items.Items.Count > 0 Then
                cmd_Up.Enabled = True
            Else
                cmd_Up.Enabled = False
            End If
            cmd_Down.Enabled = False
            cmd_Delete.Enabled = True
        Else                                                                'Element in the middle of the list
            cmd_Up.Enabled = True
            cmd_Down.Enabled = True
            cmd_Delete.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' If neither radio button is checked, no event is raised. In multiple mode, an empty list
    ''' gives False.
    ''' </summary>
    Sub CheckData()
        If rd_OneSet.Checked Then
            RaiseEvent EnableNextButton(True)
        ElseIf rd_MultipleSet.Checked Then
            If lst_Items.Items.Count <= 0 Then
                RaiseEvent EnableNextButton(False)
            ElseIf lst_Items.Items.Count > 0 Then
                RaiseEvent EnableNextButton(True)
            End If
        End If
    End Sub
    Private Sub usrGETemplateSelWeights_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' Rechecking each time the control becomes visible resends the current state to whoever
        ' handles EnableNextButton.
        If sender.Visible Then CheckData()
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        ' The help path is set before the base OnLoad, so it is already in place when Load
        ' handlers run.
        HelpProvider4Me.HelpNamespace = InstallInfo.GetPath(False) & "MExl.chm"
        MyBase.OnLoad(e)
    End Sub

End Class
