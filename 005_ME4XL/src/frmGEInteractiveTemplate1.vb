Partial Public Class frmGEInteractiveTemplate1

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Next returns OK, Previous returns No, Cancel returns Cancel as DialogResult.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub Form2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
