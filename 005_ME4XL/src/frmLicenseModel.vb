''' <summary>
''' Lets the user pick one licensed model from radio buttons and confirms the pick before the form
''' closes. Each radio click enables OK and stores its model in the public field, so the last click
''' wins. Load resets the field to None. Closing asks for confirmation and stays open on Cancel, and
''' the caller then reads the field.
''' </summary>
Public Class frmLicenseModel

    ''' <summary>
    ''' Holds None from load until a radio button is clicked, and after that the last clicked model.
    ''' </summary>
    Public model As Licensing.MenuModel

    ''' <summary>
    ''' Each radio handler does the same two steps. Some names differ from their values: rbClust
    ''' stores Segmentation and rbMNL stores CustomerChoice.
    ''' </summary>
    Private Sub rbBass_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbBass.Click
        Me.btnOK.Enabled = True
        Me.model = Licensing.MenuModel.Bass

    End Sub

    Private Sub rbClust_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbClust.Click
        Me.btnOK.Enabled = True
        Me.model = Licensing.MenuModel.Segmentation
    End Sub

    Private Sub rbCLV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbCLV.Click
        Me.btnOK.Enabled = True
        Me.model = Licensing.MenuModel.CLV
    End Sub

    Private Sub rbConjoint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbConjoint.Click
        Me.btnOK.Enabled = True
        Me.model = Licensing.MenuModel.Conjoint
    End Sub

    Private Sub rbGE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbGE.Click
        Me.btnOK.Enabled = True
        Me.model = Licensing.MenuModel.GE
    End Sub

    Private Sub rbMNL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbMNL.Click
        Me.btnOK.Enabled = True
        Me.model = Licensing.MenuModel.CustomerChoice

    End Sub

    Private Sub rbPositioning_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbPositioning.Click
        Me.btnOK.Enabled = True
        Me.model = Licensing.MenuModel.Positioning
    End Sub

    Private Sub rbReAlloc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbReAlloc.Click
        Me.btnOK.Enabled = True
        Me.model = Licensing.MenuModel.ReAlloc
    End Sub

    Private Sub frmLicenseModel_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Runs on every close, however it starts. Cancel is the default button, so pressing Enter
        ' keeps the form open.
        e.Cancel = MessageBox.Show("Are you sure you want to enable this model?", "Choosing Single Model", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Cancel

    End Sub

    Private Sub frmLicenseModel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Resetting on each load keeps a reused instance from returning an earlier choice.
        Me.model = Licensing.MenuModel.None
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

    End Sub
End Class
