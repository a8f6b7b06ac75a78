#Region "usrGETemplateSelItems class"

Public Class usrGETemplateSelItems

#Region "usrGETemplateSelItems Events"

    ''' <summary>
    ''' Raised by CheckData. True only when the trimmed type name is not empty and the list holds at
    ''' least two items.
    ''' </summary>
    Public Event EnableNextButton(ByVal Enable As Boolean)

#End Region

#Region "usrGETemplateSelItems Constructor"

    Public Sub New()
        InitializeComponent()
    End Sub

#End Region

#Region "usrGETemplateSelItems Properties"

    ''' <summary>
    ''' Returns how many items are listed, not the items themselves.
    ''' </summary>
    Public ReadOnly Property Items() As Integer
        Get
            Return Me.lst_Items.Items.Count
        End Get
    End Property

#End Region

#Region "usrGETemplateSelItems Event Handlers"

    ''' <summary> Event handler: Here you can do all the initializations. </summary>
    Private Sub usrGETemplateSelItems_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged

        ' Refresh the data
        If sender.Visible Then Me.CheckData()

    End Sub

    ''' <summary> Event handler: Look for changes on the name of the item type, this enable the "Next" button. </summary>
    Private Sub txt_ItemType_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles txt_ItemType.Leave

        Me.CheckData()

        ' The labels follow the type name only when focus leaves the box, not on each keystroke. A
        ' blank name gives "Enter new :".
        Me.lbl_Item.Text = "Enter new " & Me.txt_ItemType.Text.Trim & ":"
        Me.lbl_ListItems.Text = "List of " & Me.txt_ItemType.Text.Trim & ":"

    End Sub

    ''' <summary> Event handler: Look for changes on the name of the item type, this enable the "Next" button. </summary>
    Private Sub txt_Item_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _
        txt_ItemType.TextChanged
        ' Call the generic test routine
        Me.CheckData()

    End Sub

    ''' <summary> Event handler: Look for changes on the items' name, this enable the "Add" button. </summary>
    Private Sub txt_Items_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Items.TextChanged

        ' Set the enabled/disabled status of the "Add" button
        If Me.txt_Items.Text.Trim <> String.Empty Then
            ' FindStringExact ignores case, so "Alpha" already in the list also blocks "alpha"
            ' here and in the Add handler.
            If Me.lst_Items.FindStringExact(Me.txt_Items.Text.Trim) = ListBox.NoMatches Then
                Me.cmd_Add.Enabled = True
            Else
                Me.cmd_Add.Enabled = False
            End If
        Else
            Me.cmd_Add.Enabled = False
        End If

    End Sub

    ''' <summary> Event handler: Simulates a click on the "Add" button if the user presses ENTER. </summary>
    Private Sub txt_Items_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Items.KeyPress

        ' Fake a click on the "Add" button
        If e.KeyChar = Chr(Keys.Enter) Then
            ' Marking the key handled keeps the Enter character from being processed further by
            ' the text box.
            e.Handled = True
            ' Enter calls the handler directly, even while the Add button is disabled, so
            ' cmd_Add_Click must repeat every check itself. Sender and e are Nothing, and the
            ' handler never reads them.
            Me.cmd_Add_Click(Nothing, Nothing)
        End If

    End Sub


    ''' <summary> Event handler: Adds an item to the list. </summary>
    Private Sub cmd_Add_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmd_Add.Click

        ' Check if the item has a value that is not present in the list
        If Me.txt_Items.Text.Trim <> String.Empty Then
            ' This repeats the test from txt_Items_TextChanged because the Enter path skips the
            ' button's Enabled state. A duplicate only beeps and leaves the text in place.
            If Me.lst_Items.FindStringExact(Me.txt_Items.Text.Trim) = ListBox.NoMatches Then
                Me.lst_Items.Items.Add(Me.txt_Items.Text.Trim)
                lst_Items_SelectedIndexChanged(Nothing, Nothing)
                ' Clearing the box raises TextChanged, which disables Add again until new text is
                ' typed.
                Me.txt_Items.Text = String.Empty
                Me.txt_Items.Focus()
                ' Next becomes possible once the second item is added.
                Me.CheckData()
            Else
                Beep()
            End If
        End If

    End Sub

    ''' <summary> Event handler: Moves the selected item up in the list. </summary>
    Private Sub cmd_Up_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmd_Up.Click

        ' Check if something is selected
        If Me.lst_Items.SelectedIndex = ListBox.NoMatches Then Exit Sub

        ' Get the current position
        Dim CurrentIndex As Integer = Me.lst_Items.SelectedIndex
        If CurrentIndex <= 0 Then Exit Sub

        ' Exchange with the previous one
        Dim SelectedItem As Object = Me.lst_Items.SelectedItem
        ' Remove then insert one place earlier. For example, the item at 2 ends at 1. Setting
        ' SelectedIndex afterwards raises SelectedIndexChanged, which resets the button states.
        Me.lst_Items.Items.RemoveAt(CurrentIndex)
        Me.lst_Items.Items.Insert(CurrentIndex - 1, SelectedItem)
        Me.lst_Items.SelectedIndex = CurrentIndex - 1

    End Sub

    ''' <summary> Event handler: Moves the selected item down in the list. </summary>
    Private Sub cmd_Down_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmd_Down.Click

        ' Check if something is selected
        If Me.lst_Items.SelectedIndex = ListBox.NoMatches Then Exit Sub

        ' Get the current position
        Dim CurrentIndex As Integer = Me.lst_Items.SelectedIndex
        If CurrentIndex >= Me.lst_Items.Items.Count - 1 Then Exit Sub

        ' Exchange with the next one
        Dim SelectedItem As Object = Me.lst_Items.SelectedItem
        ' Same swap toward the end. For example, the item at 1 ends at 2.
        Me.lst_Items.Items.RemoveAt(CurrentIndex)
        Me.lst_Items.Items.Insert(CurrentIndex + 1, SelectedItem)
        Me.lst_Items.SelectedIndex = CurrentIndex + 1

    End Sub


    ''' <summary> Event handler: Deletes the selected item from the list. </summary>
    Private Sub cmd_Delete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmd_Delete.Click

        ' Check if something is selected
        If Me.lst_Items.SelectedIndex = ListBox.NoMatches Then Exit Sub
        Me.lst_Items.Items.RemoveAt(Me.lst_Items.SelectedIndex)
        ' Next is disabled again when fewer than two items remain.
        Me.CheckData()

    End Sub

    ''' <summary> Event handler: Enables and disables the "Up", "Down" and "Delete" buttons. </summary>
    Private Sub lst_Items_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lst_Items.SelectedIndexChanged

        If Me.lst_Items.SelectedIndex = ListBox.NoMatches Then
            ' Disable the "Up", "Down" and "Delete" buttons. 
            Me.cmd_Up.Enabled = False
            Me.cmd_Down.Enabled = False
            Me.cmd_Delete.Enabled = False
        Else
            ' With three items, index 0 enables Down and Delete, index 2 enables Up and Delete,
            ' and index 1 enables all three.
            If Me.lst_Items.SelectedIndex = 0 Then
                ' Disable the "Up" button. 
                Me.cmd_Up.Enabled = False

                ' Enable or disable the "Down" button
                If Me.lst_Items.Items.Count > 1 Then
                    Me.cmd_Down.Enabled = True
                Else
                    Me.cmd_Down.Enabled = False
                End If
                Me.cmd_Delete.Enabled = True
            Else
                If Me.lst_Items.SelectedIndex = Me.lst_Items.Items.Count - 1 Then
                    If Me.lst_Items.Items.Count > 0 Then
                        Me.cmd_Up.Enabled = True
                    Else
                        Me.cmd_Up.Enabled = False
                    End If
                    ' Disable the "Down" button. 
                    Me.cmd_Down.Enabled = False
                    Me.cmd_Delete.Enabled = True
                Else
                    ' Enable the "Up", "Down" and "Delete" buttons. 
                    Me.cmd_Up.Enabled = True
                    Me.cmd_Down.Enabled = True
                    Me.cmd_Delete.Enabled = True
                End If
            End If
        End If

    End Sub
#End Region

#Region "usrGETemplateSelItems Methods"

    ''' <summary> Enable or disable the Next button, depending on the data. </summary>
    Public Sub CheckData()

        ' Check if we have content
        If Me.txt_ItemType.Text.Trim.Length = 0 Or Me.lst_Items.Items.Count <= 1 Then
            'Raise an event
            RaiseEvent EnableNextButton(False)
        ElseIf Me.txt_ItemType.Text.Trim.Length > 0 And Me.lst_Items.Items.Count > 1 Then
            'Raise an event
            RaiseEvent EnableNextButton(True)
        End If

    End Sub

#End Region

#Region "usrGETemplateSelItems OnLoad Event"

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)

        ' The help keyword set in the designer is looked up in this file under the install path.
        Me.HelpProvider4Me.HelpNamespace = InstallInfo.GetPath(False) & "MExl.chm"
        MyBase.OnLoad(e)

    End Sub

#End Region

End Class
#End Region
