' A dialog that asks whether to delete screened data, records which of four buttons the user
' clicked, and hands that choice back through a read-only property. The caller sets the prompt
' text through a write-only property, shows the form, then reads the choice.
Imports System.Windows.Forms
Public Class frmDataScreeningDeletePrompt

    ''' <summary>
    ''' Holds the most recent click; before any button is clicked it keeps the enum's default zero
    ''' value.
    ''' </summary>
    Dim _dataScreenDeleteOptions As enDataScrnDeleteOptions
#Region " Rich User Interfaces"

#End Region

#Region " User Interface "
    Public ReadOnly Property DataScreenDeleteOption() As enDataScrnOptions

        Get
            ' CType converts by underlying numeric value, so each member of the two enums must
            ' share the same number.
            Return CType(_dataScreenDeleteOptions, enDataScrnOptions)
        End Get

    End Property
    Public WriteOnly Property Message() As String
        Set(ByVal Value As String)
            ' Writes straight to the label, so set it before showing the form.
            Me.lblMessage.Text = Value
        End Set
    End Property
#End Region

    Private Sub frmDataScreeningDeletePrompt_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Each button handler overwrites the same field, so the last click wins.
    ''' </summary>
    Private Sub btnYesToAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnYesToAll.Click
        Try
            _dataScreenDeleteOptions = enDataScrnDeleteOptions.YesToAll
        Catch ex As Exception
            MessageBox.Show(ex.Message, "YesToAll Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnNo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNo.Click
        Try
            _dataScreenDeleteOptions = enDataScrnDeleteOptions.No
        Catch ex As Exception
            MessageBox.Show(ex.Message, "No Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnNoToAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNoToAll.Click
        Try
            _dataScreenDeleteOptions = enDataScrnDeleteOptions.NoToAll
        Catch ex As Exception
            MessageBox.Show(ex.Message, "NoToAll Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnYes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnYes.Click
        Try
            _dataScreenDeleteOptions = enDataScrnDeleteOptions.Yes
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Yes Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        ' Set before MyBase.OnLoad so the help file path is already in place when the Load event
        ' is raised.
        HelpProvider4Me.HelpNamespace = InstallInfo.GetPath(False) & "MExl.chm"
        MyBase.OnLoad(e)
    End Sub

End Class
