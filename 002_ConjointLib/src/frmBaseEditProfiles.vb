''' <summary>
''' Runs a dialog for building and editing a list of product profiles against a StudyDesign, with
''' one combo box per attribute and a list box of profile names. Each profile is stored in contents
''' as an ArrayList whose element 0 is the label and whose element i+1 is the chosen level index for
''' attribute i. The caller must run initComboboxArray, setStudyDesign, setContents and
''' setComboboxesForStudyDesign before the form is used. The change handlers then route through
''' handleComboClick, which gates adding, and updateExistingRow, which writes edits back into the
''' selected row. The shouldUpdateRow flag stops programmatic control changes from being written
''' back as edits.
''' </summary>
Public Class frmBaseEditProfiles
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the seven attribute combo boxes in attribute order, so attribute i is always edited
    ''' through attribCombos(i); at most seven attributes can be shown.
    ''' </summary>
    Public attribCombos As ArrayList
    Public dsgn As StudyDesign
    Public contents As ArrayList
    ''' <summary>
    ''' True only while a stored profile is selected and its values are loaded into the controls;
    ''' when False, control changes are not copied into contents.
    ''' </summary>
    Public shouldUpdateRow As Boolean

    Public Sub setStudyDesign(ByVal value As StudyDesign)
        dsgn = value
    End Sub

    Public Sub setContents(ByVal value As ArrayList)
        contents = value
    End Sub

    ''' <summary>
    ''' Must run before any method that indexes attribCombos, because those methods would otherwise
    ''' hit a Nothing list.
    ''' </summary>
    Public Sub initComboboxArray()
        attribCombos = New ArrayList
        attribCombos.Add(ComboBox1)
        attribCombos.Add(ComboBox2)
        attribCombos.Add(ComboBox3)
        attribCombos.Add(ComboBox4)
        attribCombos.Add(ComboBox5)
        attribCombos.Add(ComboBox6)
        attribCombos.Add(ComboBox7)
    End Sub


    Public Sub setForNewProfiles()
        lblHeader.Text = "Please create the New Product Profiles.  These profiles are prototypes for which you would like to estimate potential market shares if launched."
        gbProfileDefn.Text = "New Product Profile"
        lblProfileName.Text = "New Product Label:"
        gbProfileList.Text = "List of New Product Profiles"
    End Sub

    Public Sub setForExistingProfiles()
        lblHeader.Text = "Please create the Existing Product Profiles that currently exist in the marketplace."
        gbProfileDefn.Text = "Existing Product Profile"
        lblProfileName.Text = "Existing Product Label:"
        gbProfileList.Text = "List of Existing Product Profiles"
    End Sub

    ''' <summary>
    ''' Item 0 of each combo is the attribute name prefixed with dashes, so level j sits at combo
    ''' index j+1; combos beyond the design's attribute count are emptied and hidden.
    ''' </summary>
    Public Sub setComboboxesForStudyDesign()
        Dim i, j As Integer
        For i = 0 To attribCombos.Count - 1
            CType(attribCombos(i), ComboBox).Items.Clear()
            If i < dsgn.getNumAttributes Then
                CType(attribCombos(i), ComboBox).Visible = True
                CType(attribCombos(i), ComboBox).Items.Add("---" + dsgn.getAttribute(i))
                For j = 0 To dsgn.getNumLevels(i) - 1
                    CType(attribCombos(i), ComboBox).Items.Add(dsgn.getLevels(i, j))
                Next
            Else
                CType(attribCombos(i), ComboBox).Visible = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' Selecting index 0 puts each visible combo on its header item, which handleComboClick treats
    ''' as "nothing chosen", so a new profile cannot be added until every attribute has a real
    ''' level.
    ''' </summary>
    Public Sub setComboboxesForNew()
        Dim i As Integer
        For i = 0 To attribCombos.Count - 1
            If i < dsgn.getNumAttributes Then CType(attribCombos(i), ComboBox).SelectedIndex = 0
        Next
        tbProdLabel.Text = ""
        ' Clearing the list selection also fires lbProfiles_SelectedIndexChanged, which turns
        ' shouldUpdateRow off.
        lbProfiles.SelectedIndex = -1
        updateButtons()
    End Sub

    ''' <summary>
    ''' Enables btnAddToList only when the label is non-empty and every attribute combo is past its
    ''' header item. sender is not used, which is why the move and delete handlers can pass Nothing.
    ''' </summary>
    Private Sub handleComboClick(ByVal sender As Object)
        Dim i As Integer
        ' go through combos.  if not all of them have something selected, then
        ' disable btnAddToList.  Otherwise, enable it.  When adding combo profiles,
        ' go through the attribCombos in turn
        If tbProdLabel.Text = "" Then
            btnAddToList.Enabled = False
            Exit Sub
        End If
        For i = 0 To dsgn.getNumAttributes - 1
            If CType(attribCombos(i), ComboBox).SelectedIndex <= 0 Then
                btnAddToList.Enabled = False
                Exit Sub
            End If
        Next
        btnAddToList.Enabled = True
        ' updateButtons runs after the enable and turns btnAddToList off again whenever a list row
        ' is selected, so Add stays off while an existing profile is being edited.
        updateButtons()
    End Sub

    ''' <summary>
    ''' Copies only the control that raised the change into the selected row. For example, choosing
    ''' combo index 3 in attribute 1 stores level 2 in row(2). A header selection (index 0) leaves
    ''' the stored level unchanged.
    ''' </summary>
    Private Sub updateExistingRow(ByVal sender As Object)
        If Not shouldUpdateRow Then Exit Sub
        ' Clearing the flag first keeps change events raised by this method's own list refresh
        ' from writing into the row while it is being rewritten. The Finally block turns the flag
        ' back on even if an exception is thrown.
        shouldUpdateRow = False
        Try
            Dim i As Integer
            Dim row As ArrayList
            Dim index As Integer
            index = lbProfiles.SelectedIndex
            If index >= 0 Then
                row = CType(contents(index), ArrayList)
                If sender Is tbProdLabel Then
                    row(0) = tbProdLabel.Text
                    ' Rebuilding the list box drops its selection, so the old index is restored
                    ' right afterwards to keep the same row selected.
                    updateListbox()
                    lbProfiles.SelectedIndex = index
                End If
                For i = 0 To dsgn.getNumAttributes - 1
                    If sender Is attribCombos(i) Then
                        If CType(attribCombos(i), System.Windows.Forms.ComboBox).SelectedIndex > 0 Then
                            row(i + 1) = CType(attribCombos(i), System.Windows.Forms.ComboBox).SelectedIndex - 1
                        End If
                    End If
                Next
            End If
        Finally
            shouldUpdateRow = True
        End Try
    End Sub

    Private Sub btnAddToList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddToList.Click
        ' Turned off before the controls are reset, so returning the combos to their header items
        ' does not overwrite a stored profile.
        shouldUpdateRow = False
        addToList()
        setComboboxesForNew()
        btnAddToList.Enabled = False
        updateListbox()
        tbProdLabel.Focus()
    End Sub

    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        shouldUpdateRow = False
        setComboboxesForNew()
        btnAddToList.Enabled = False

    End Sub

    ''' <summary>
    ''' Every combo handler does the same two things in order: it refreshes the Add button state,
    ''' then it writes the change to the selected row, if there is one.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        handleComboClick(sender)
        updateExistingRow(sender)
    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        handleComboClick(sender)
        updateExistingRow(sender)
    End Sub

    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        handleComboClick(sender)
        updateExistingRow(sender)
    End Sub

    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox7.SelectedIndexChanged
        handleComboClick(sender)
        updateExistingRow(sender)
    End Sub

    Private Sub ComboBox5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox6.SelectedIndexChanged
        handleComboClick(sender)
        updateExistingRow(sender)
    End Sub

    Private Sub ComboBox6_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        handleComboClick(sender)
        updateExistingRow(sender)
    End Sub

    Private Sub ComboBox7_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
        handleComboClick(sender)
        updateExistingRow(sender)
    End Sub

    Private Sub tbProdLabel_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbProdLabel.TextChanged
        handleComboClick(sender)
        updateExistingRow(sender)
    End Sub

    ''' <summary>
    ''' Rebuilds the list box from row(0) of each profile, so the order of the list items always
    ''' matches the order of contents. Clearing the list drops any selection.
    ''' </summary>
    Public Sub updateListbox()
        Dim i As Integer
        lbProfiles.Items.Clear()
        Dim row As ArrayList
        Dim profileName As String
        For i = 0 To contents.Count - 1
            row = CType(contents(i), ArrayList)
            profileName = CType(row(0), String)
            lbProfiles.Items.Add(profileName)
        Next
    End Sub

    ''' <summary>
    ''' Stores each attribute's combo index minus one, that is, the zero-based level index. This
    ''' relies on handleComboClick having ensured that no combo is still on its header item.
    ''' </summary>
    Private Sub addToList()
        Dim i As Integer
        Dim row As New ArrayList
        Dim comboIndex As Integer
        row.Add(tbProdLabel.Text)
        For i = 0 To dsgn.getNumAttributes - 1
            comboIndex = CType(attribCombos(i), System.Windows.Forms.ComboBox).SelectedIndex - 1
            row.Add(comboIndex)
        Next
        contents.Add(row)
        updateButtons()
    End Sub

    ''' <summary>
    ''' Up is disabled on the first row and Down on the last. For example, with 3 profiles and row 2
    ''' selected, Up is on and Down is off. Both are off when fewer than two profiles exist or
    ''' nothing is selected.
    ''' </summary>
    Public Sub updateButtons()
        ' move items up and down
        If contents.Count < 2 Then
            btnUp.Enabled = False
            btnDown.Enabled = False
        Else
            If lbProfiles.SelectedIndex = -1 Then
                btnUp.Enabled = False
                btnDown.Enabled = False
            ElseIf lbProfiles.SelectedIndex = 0 Then
                btnUp.Enabled = False
                btnDown.Enabled = True
            ElseIf lbProfiles.SelectedIndex = contents.Count - 1 Then
                btnUp.Enabled = True
                btnDown.Enabled = False
            Else
                btnUp.Enabled = True
                btnDown.Enabled = True
            End If
        End If

        ' delete selected items
        If lbProfiles.SelectedIndex < 0 Then
            btnDelete.Enabled = False
        Else
            btnAddToList.Enabled = False
            btnDelete.Enabled = True
        End If

        ' Next/OK is enabled only when at least one profile exists, so the dialog cannot be
        ' finished with an empty list.
        If contents.Count > 0 Then
            btnNext.Enabled = True
        Else
            btnNext.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Loading a selected row sets each combo to its stored level plus one to skip the header item.
    ''' shouldUpdateRow is turned on only after loading, so the loaded values are not written back
    ''' as edits.
    ''' </summary>
    Private Sub lbProfiles_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbProfiles.SelectedIndexChanged
        updateButtons()

        If lbProfiles.SelectedIndex >= 0 Then
            Dim row As ArrayList
            Dim combo As ComboBox
            Dim i As Integer
            Dim comboIndex As Integer
            row = CType(contents(lbProfiles.SelectedIndex), ArrayList)
            tbProdLabel.Text = row(0)
            For i = 0 To dsgn.getNumAttributes - 1
                comboIndex = row(i + 1)
                combo = CType(attribCombos(i), ComboBox)
                combo.SelectedIndex = comboIndex + 1
            Next
            shouldUpdateRow = True
        Else
            shouldUpdateRow = False
        End If
    End Sub

    ''' <summary>
    ''' The ampersand marks the access key. The button reads Next when another page follows and OK
    ''' when this dialog is the last step.
    ''' </summary>
    Public Sub setHasNext(ByVal status As Boolean)
        If status Then
            btnNext.Text = "&Next >"
        Else
            btnNext.Text = "&OK"
        End If
    End Sub

    ''' <summary>
    ''' Saves the flag and turns it off, so that refreshing the list and clearing the selection do
    ''' not edit any row. The saved value is restored in Finally.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim index As Integer
        Dim wasShouldUpdateRow As Boolean
        wasShouldUpdateRow = shouldUpdateRow
        shouldUpdateRow = False
        Try
            index = lbProfiles.SelectedIndex
            If index >= 0 Then
                contents.RemoveAt(index)
                updateListbox()
                lbProfiles.SelectedIndex = -1
                handleComboClick(Nothing)
                updateButtons()
            End If
        Finally
            shouldUpdateRow = wasShouldUpdateRow
        End Try
    End Sub

    ''' <summary>
    ''' Swaps the selected profile with the one above it and keeps the same profile selected at its
    ''' new position. Nothing happens on the first row or when nothing is selected.
    ''' </summary>
    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click
        Dim index As Integer
        Dim wasShouldUpdateRow As Boolean
        wasShouldUpdateRow = shouldUpdateRow
        shouldUpdateRow = False
        Try
            index = lbProfiles.SelectedIndex
            If index > 0 Then
                Dim row As ArrayList
                row = CType(contents(index), ArrayList)
                contents(index) = contents(index - 1)
                contents(index - 1) = row
                updateListbox()
                lbProfiles.SelectedIndex = index - 1
                handleComboClick(Nothing)
                updateButtons()
            End If
        Finally
            shouldUpdateRow = wasShouldUpdateRow
        End Try
    End Sub

    ''' <summary>
    ''' Swaps the selected profile with the one below it. The bound check uses the list box count,
    ''' which equals contents.Count after updateListbox, so the last row cannot move down.
    ''' </summary>
    Private Sub btnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDown.Click
        Dim index As Integer
        Dim wasShouldUpdateRow As Boolean
        wasShouldUpdateRow = shouldUpdateRow
        shouldUpdateRow = False
        Try
            index = lbProfiles.SelectedIndex
            If index >= 0 And index < lbProfiles.Items.Count - 1 Then
                Dim row As ArrayList
                row = CType(contents(index), ArrayList)
                contents(index) = contents(index + 1)
                contents(index + 1) = row
                updateListbox()
                lbProfiles.SelectedIndex = index + 1
                handleComboClick(Nothing)
                updateButtons()
            End If
        Finally
            shouldUpdateRow = wasShouldUpdateRow
        End Try
    End Sub

    ''' <summary>
    ''' Points the help provider at a help file in the install folder before the base load runs.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        HelpProvider4Me.HelpNamespace = InstallInfo.GetPath(False) & "MExl.chm"
        MyBase.OnLoad(e)
    End Sub

End Class
