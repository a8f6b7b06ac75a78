' Provides a base wizard form whose control events each call an empty Overridable hook, so derived
' forms supply the behaviour for adding, editing, reordering and deleting list entries. The
' list-add hook runs from both the add button and the Enter key in the text box. OnLoad fills and
' preselects the ordering combo box before the base load runs. The force-ordering check box passes
' its state to orderingEnabled.
Option Explicit On 

Imports System.Collections.Generic
Imports System.Windows.Forms

Public Class frmBaseGenStudyDesignTemplWizMain

    Private Sub btnAddToList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddToList.Click
        addToList()
    End Sub

    ''' <summary>
    ''' Runs from both the add button and the Enter key in the text box, so overrides behave the
    ''' same for either.
    ''' </summary>
    Public Overridable Sub addToList()

    End Sub

    Private Sub tbEnterText_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbEnterText.TextChanged
        enterTextChanged()
    End Sub


    Public Overridable Sub enterTextChanged()

    End Sub


    Private Sub lbContents_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbContents.SelectedIndexChanged
        contentsSelChanged()
    End Sub


    Public Overridable Sub contentsSelChanged()


    End Sub

    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click
        clickUp()
    End Sub


    Public Overridable Sub clickUp()


    End Sub

    Private Sub btnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDown.Click
        clickDown()
    End Sub


    Public Overridable Sub clickDown()


    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        clickDelete()
    End Sub


    Public Overridable Sub clickDelete()

    End Sub

    Private Sub tbEnterText_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbEnterText.KeyPress
        ' Keys.Enter converted to a character matches the carriage return that the Enter key
        ' produces in KeyPress.
        If (e.KeyChar = ChrW(Keys.Enter)) Then
            addToList()
        End If
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        HelpProvider4Me.HelpNamespace = InstallInfo.GetPath(False) + "MExl.chm"
        cbOrdering.Items.AddRange(New Object() {"Decreasing", "Increasing"})
        ' Index 1 selects "Increasing". Setting it raises SelectedIndexChanged, so
        ' orderingSelChanged already runs here, before MyBase.OnLoad raises Load.
        cbOrdering.SelectedIndex = 1
        MyBase.OnLoad(e)
    End Sub


    Private Sub cbOrdering_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbOrdering.SelectedIndexChanged

        orderingSelChanged()

    End Sub

    ''' <summary>
    ''' A code change to the selection fires only SelectedIndexChanged, but a user pick fires it and
    ''' SelectionChangeCommitted, so overrides should allow for two calls in a row.
    ''' </summary>
    Public Overridable Sub orderingSelChanged()

    End Sub

    Private Sub cbOrdering_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbOrdering.SelectionChangeCommitted

        orderingSelChanged()

    End Sub

    Private Sub frmBaseGenStudyDesignTemplWizMain_ContextMenuStripChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ContextMenuStripChanged

    End Sub


    ''' <summary>
    ''' Receives the force-ordering check box's new Checked value each time it changes.
    ''' </summary>
    Public Overridable Sub orderingEnabled(ByVal setting As Boolean)

    End Sub

    Private Sub cbForceOrdering_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbForceOrdering.CheckedChanged
        orderingEnabled(cbForceOrdering.Checked)
    End Sub

End Class
