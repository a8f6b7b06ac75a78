''' <summary>
''' Drives a wizard form that builds a list of study-design entries and keeps all state in a
''' StudyDesignController, using the form only as a view. Each user action forwards the typed text
''' or the list selection to the controller, then calls UpdateGUI. UpdateGUI rereads button states,
''' captions, list contents and the selected entry's ordering from the controller. An entry's
''' ordering is an integer whose sign maps to the ordering combo box: 0 means no forced ordering, a
''' negative value selects item 0 and a positive value selects item 1. setController must be called
''' before any handler runs, because every handler dereferences cntrlr.
''' </summary>
Public Class genStudyDesignTmplWizMain
    Inherits frmBaseGenStudyDesignTemplWizMain

    Protected cntrlr As StudyDesignController
    Public Sub setController(ByVal value As StudyDesignController)
        cntrlr = value
        UpdateGUI()
    End Sub

    Public Sub UpdateUpDownDeleteButtons()
        Me.btnDelete.Enabled = cntrlr.DeleteEnabled()
        Me.btnDown.Enabled = cntrlr.DownEnabled()
        Me.btnUp.Enabled = cntrlr.UpEnabled()
    End Sub

    ''' <summary>
    ''' Reads every piece of view state from the controller, so handlers call this after each change
    ''' instead of adjusting controls themselves.
    ''' </summary>
    Public Sub UpdateGUI()
        UpdateUpDownDeleteButtons()
        Me.btnAddToList.Enabled = cntrlr.AddToListEnabled()
        Me.btnCancel.Enabled = cntrlr.CancelEnabled()
        Me.btnNext.Enabled = cntrlr.NextEnabled()
        Me.btnPrev.Enabled = cntrlr.PrevEnabled()
        Me.lblFullCaption.Text = cntrlr.getFullCaption()

        Me.lblListOfAttribOrLevel.Text = cntrlr.getAttribOrLevelList()

        Me.gbAttribOrLevel.Text = cntrlr.getAttribOrLevelGroup()

        Me.lblAttribOrLevel.Text = cntrlr.getNewAttribOrLevel()

        Dim i As Integer
        Dim bOrderingVisible As Boolean = cntrlr.IsOrderingVisible()
        Me.cbOrdering.Visible = bOrderingVisible
        Me.cbForceOrdering.Visible = bOrderingVisible
        Dim bOrderingEnabled As Boolean = cntrlr.IsOrderingEnabled(lbContents.SelectedIndex)
        Me.cbOrdering.Enabled = bOrderingEnabled

        ' The selection is saved before the list is cleared, because Items.Clear resets
        ' SelectedIndex to -1; it is restored at the end so the same row stays selected after the
        ' refresh.
        Dim ndx As Integer = Me.lbContents.SelectedIndex
        ' This test requires ndx > 0, so a selection on row 0 leaves the ordering controls as they
        ' were; UpdateOrdering accepts row 0.
        If (bOrderingVisible And cntrlr.getContentsSize() > 0 And ndx > 0) Then
            If cntrlr.getOrderingValue(ndx) = 0 Then
                Me.cbForceOrdering.Checked = False
                Me.cbOrdering.SelectedIndex = -1
                Me.cbOrdering.Enabled = False
            ElseIf cntrlr.getOrderingValue(ndx) < 0 Then
                Me.cbForceOrdering.Checked = True
                Me.cbOrdering.SelectedIndex = 0
                Me.cbOrdering.Enabled = True
            ElseIf cntrlr.getOrderingValue(ndx) > 0 Then
                Me.cbForceOrdering.Checked = True
                Me.cbOrdering.SelectedIndex = 1
                Me.cbOrdering.Enabled = True
            Else
                Throw New Exception("Ordering Value failed to compare as a number")
            End If
        End If

        Me.lbContents.Items.Clear()
        For i = 0 To cntrlr.getContentsSize - 1
            Me.lbContents.Items.Add(cntrlr.getContent(i))
        Next
        Me.lbContents.SelectedIndex = ndx
    End Sub

    ''' <summary>
    ''' After the add, setOrdering with index -1 resets the pending entry's ordering to 0, so the
    ''' next typed entry starts without forced ordering; the controls are then cleared to match.
    ''' </summary>
    Public Overrides Sub addToList()
        cntrlr.setInputText(Me.tbEnterText.Text)
        cntrlr.ClickAddToList()
        cntrlr.setOrdering(-1, 0)
        UpdateGUI()
        ' Set after UpdateGUI, so the selection restored by the refresh is dropped and no row is
        ' selected for the next entry.
        Me.lbContents.SelectedIndex = -1
        Me.tbEnterText.Text = ""
        Me.cbForceOrdering.Checked = False
        Me.cbOrdering.SelectedIndex = -1
        Me.cbOrdering.Enabled = False
        Me.tbEnterText.Focus()
    End Sub

    Public Overrides Sub enterTextChanged()
        cntrlr.setInputText(Me.tbEnterText.Text)
        UpdateGUI()
    End Sub

    ''' <summary>
    ''' Only the button states and the ordering controls depend on the selection, so the list is not
    ''' rebuilt here.
    ''' </summary>
    Public Overrides Sub contentsSelChanged()
        Me.cntrlr.selInList(Me.lbContents.SelectedIndex)
        UpdateUpDownDeleteButtons()

        UpdateOrdering()
    End Sub

    Public Overrides Sub clickUp()
        Me.cntrlr.MoveUp(Me.lbContents.SelectedIndex)
        ' Moves the selection up with the item; the guard keeps it from going below 0 when the top
        ' row is selected.
        If (Me.lbContents.SelectedIndex > 0) Then
            Me.lbContents.SelectedIndex -= 1
        End If
        UpdateGUI()
    End Sub

    Public Overrides Sub clickDown()
        Me.cntrlr.MoveDown(Me.lbContents.SelectedIndex)
        ' Capped at the last row; for example, with 4 entries a selection at index 3 is left
        ' unchanged.
        If (Me.lbContents.SelectedIndex < Me.cntrlr.getContentsSize - 1) Then
            Me.lbContents.SelectedIndex += 1
        End If
        UpdateGUI()
    End Sub

    Public Overrides Sub clickDelete()
        Me.cntrlr.Delete(Me.lbContents.SelectedIndex)
        ' After a delete the old index no longer names the same entry, so the selection is cleared
        ' before the refresh.
        Me.lbContents.SelectedIndex = -1
        UpdateGUI()
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        ' The help file name is appended to the path returned by InstallInfo.GetPath(False).
        HelpProvider4Me.HelpNamespace = ConjointLib.InstallInfo.GetPath(False) & "MExl.chm"
        Me.cbForceOrdering.Checked = False
        Me.cbOrdering.SelectedIndex = -1
        Me.cbOrdering.Enabled = False
    End Sub

    Private Sub UpdateOrdering()
        ' Applies to any real selection, including row 0; with no selection only the combo box is
        ' cleared and the check box keeps its state.
        If cntrlr.IsOrderingVisible() And Me.cntrlr.getContentsSize() > 0 And Me.lbContents.SelectedIndex > -1 Then
            Dim val As Integer = Me.cntrlr.getOrderingValue(Me.lbContents.SelectedIndex)
            If val = 0 Then
                Me.cbForceOrdering.Checked = False
                Me.cbOrdering.SelectedIndex = -1
                Me.cbOrdering.Enabled = False
            ElseIf val < 0 Then
                Me.cbForceOrdering.Checked = True
                Me.cbOrdering.SelectedIndex = 0
                Me.cbOrdering.Enabled = True
            ElseIf val > 0 Then
                Me.cbForceOrdering.Checked = True
                Me.cbOrdering.SelectedIndex = 1
                Me.cbOrdering.Enabled = True
            End If
        Else
            Me.cbOrdering.SelectedIndex = -1
        End If
    End Sub
    Public Overrides Sub orderingSelChanged()
        ' Combo item 0 stores -1 and item 1 stores +1, the reverse of UpdateOrdering's mapping;
        ' nothing is stored unless forcing is checked.
        If (cntrlr.IsOrderingVisible() And Me.cbForceOrdering.Checked) Then
            If (Me.cbOrdering.SelectedIndex = 0) Then
                cntrlr.setOrdering(Me.lbContents.SelectedIndex, -1)
            ElseIf (Me.cbOrdering.SelectedIndex = 1) Then
                cntrlr.setOrdering(Me.lbContents.SelectedIndex, 1)
            End If
            UpdateGUI()
        End If
    End Sub

    Public Overrides Sub orderingEnabled(ByVal setting As Boolean)
        If (cntrlr.IsOrderingVisible()) Then
            Dim ndx As Integer
            ' While the add button is enabled, the check box applies to the entry being typed,
            ' addressed as index -1; otherwise it applies to the selected row.
            If (cntrlr.AddToListEnabled()) Then
                ndx = -1
            Else
                ndx = Me.lbContents.SelectedIndex
            End If

            ' Turning forcing on defaults the ordering to -1, which is combo item 0; turning it
            ' off resets the ordering to 0.
            If setting Then
                cntrlr.setOrderingEnabled(ndx, True)
                cntrlr.setOrdering(ndx, -1)
            Else
                cntrlr.setOrderingEnabled(ndx, False)
                cntrlr.setOrdering(ndx, 0)
            End If
            UpdateGUI()
        End If
    End Sub
End Class
