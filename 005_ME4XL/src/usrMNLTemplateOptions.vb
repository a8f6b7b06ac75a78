' Gives a user control for entering three whole-number template settings: respondents, cases and
' variables. Each property reads and writes the value of its own numeric field, so callers and the
' user share one value with no separate copy. On load, the control points its help provider at a
' help file in the install path.
Imports MEXLgui
Imports ConjointLib

#Region " usrMNLTemplateOptions "

''' <summary>
''' with the MNL template options window we set up what goes into the template
''' </summary>
Public Class usrMNLTemplateOptions
    Inherits System.Windows.Forms.UserControl
#Region " Windows Form Designer generated code "

    Public Sub New()
        InitializeComponent()
    End Sub

#End Region


    Public Property Respondents() As Integer
        Get
            ' The field's Value is a Decimal and is turned into an Integer on return.
            Return num_Respondents.Value
        End Get
        Set(ByVal Value As Integer)
            ' A value outside the field's Minimum–Maximum range throws
            ' ArgumentOutOfRangeException.
            num_Respondents.Value = Value
        End Set
    End Property

    Public Property Cases() As Integer
        Get
            Return num_Cases.Value
        End Get
        Set(ByVal Value As Integer)
            num_Cases.Value = Value
        End Set
    End Property

    Public Property Variables() As Integer
        Get
            Return num_Variables.Value
        End Get
        Set(ByVal Value As Integer)
            num_Variables.Value = Value
        End Set
    End Property

#Region "Activate Help"
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        ' Set before the base OnLoad so Load handlers already find help in place.
        HelpProvider4Me.HelpNamespace = InstallInfo.GetPath(False) & "MExl.chm"
        MyBase.OnLoad(e)
    End Sub
#End Region
End Class
#End Region
