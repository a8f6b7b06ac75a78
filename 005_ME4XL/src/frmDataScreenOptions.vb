' Shows a dialog where the user picks how to handle a data screen by choosing one of four radio
' buttons. Each button's CheckedChanged handler records the matching enDataScrnOptions value in
' one shared field, and the caller reads that field through DataScreenOption after the dialog
' closes. The caller sets the message text through DataScreenOptionCaption before showing the
' form.
Option Strict On
Option Explicit On 

Partial Public Class frmDataScreenOptions
	Inherits System.Windows.Forms.Form

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

	End Sub

    ''' <summary>
    ''' Holds the enum's default value until one of the radio handlers below runs, so a caller that
    ''' reads DataScreenOption before any button changes gets that default.
    ''' </summary>
    Dim _dataScreenOptions As enDataScrnOptions
    Public ReadOnly Property DataScreenOption() As enDataScrnOptions
        Get
            Return _dataScreenOptions
        End Get
    End Property
    WriteOnly Property DataScreenOptionCaption() As String

        Set(ByVal Value As String)
            lblMsg.Text = Value
        End Set
    End Property
    ''' <summary>
    ''' Each of the four handlers follows the same pattern: it overwrites the shared field with its
    ''' own option, so the field holds whichever option's event fired last.
    ''' </summary>
    Private Sub rd_DeleteAndTryAgain_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rd_DeleteAndTryAgain.CheckedChanged
        Try
            _dataScreenOptions = enDataScrnOptions.DeleteAndTryAgain
        Catch ex As Exception
            MessageBox.Show(ex.Message, "DeleteAndTryAgain Checked Changed Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub rd_OutputResultAndAbort_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rd_OutputResultAndAbort.CheckedChanged
        Try
            _dataScreenOptions = enDataScrnOptions.OutputResultAndAbort
        Catch ex As Exception
            MessageBox.Show(ex.Message, "OutputResultAndAbort Checked Changed Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub rd_Abort_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rd_Abort.CheckedChanged
        Try
            _dataScreenOptions = enDataScrnOptions.Abort
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Abort Checked Changed Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub rd_Continue_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rd_Continue.CheckedChanged
        Try
            _dataScreenOptions = enDataScrnOptions.Continue
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Continue Checked Changed Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' The help file path is assigned before MyBase.OnLoad raises the Load event, so any Load
    ''' handlers already see the help namespace in place.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        Me.HelpProvider4Me.HelpNamespace = InstallInfo.GetPath(False) & "MExl.chm"
        MyBase.OnLoad(e)

    End Sub
End Class
