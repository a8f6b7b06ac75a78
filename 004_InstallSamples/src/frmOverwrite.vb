''' <summary>
''' Yes, Yes to all, No, Cancel return Yes, OK, No, Cancel.
''' </summary>
Public Class frmOverwrite

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

End Class
