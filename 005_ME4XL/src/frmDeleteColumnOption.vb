' Lets the user choose between two columns, each shown as a radio button with a caller-given
' caption and a hidden integer ID. The caller passes both IDs to the constructor and reads
' SelectedColumnID after the dialog closes.
Option Strict On
Option Explicit On 

Partial Public Class frmDeleteColumnOption
	Inherits System.Windows.Forms.Form

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

	End Sub

    Dim _Col1_ID As Integer
    Dim _Col2_ID As Integer
    ''' <summary>
    ''' Any state other than rd_Column1 checked returns the second ID. For example, with IDs 3 and
    ''' 7, the property returns 3 only when the first button is checked, and 7 otherwise.
    ''' </summary>
    ReadOnly Property SelectedColumnID() As Integer
        Get
            If rd_Column1.Checked Then
                Return _Col1_ID
            Else
                Return _Col2_ID
            End If
        End Get
    End Property
    WriteOnly Property DeleteColumnOptionCaption() As String

        Set(ByVal Value As String)
            lblMsg.Text = Value
        End Set
    End Property

    Public Sub New(ByVal Col1_ID As Integer, ByVal Col1_Caption As String, ByVal Col2_ID As Integer, ByVal Col2_Caption As String)
        ' This must run first, because it calls InitializeComponent, which creates the radio
        ' buttons whose Text is set below.
        MyClass.New()

        _Col1_ID = Col1_ID
        rd_Column1.Text = Col1_Caption
        _Col2_ID = Col2_ID
        rd_Column2.Text = Col2_Caption
    End Sub


    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)

        Me.HelpProvider4Me.HelpNamespace = InstallInfo.GetPath(False) & "MExl.chm"
        MyBase.OnLoad(e)

    End Sub

End Class
