''' <summary>
''' A dialog form that holds four integer settings: respondents, cases, variables and alternatives.
''' Each property reads from and writes directly to its numeric control, with no copy kept, so a
''' caller can preset the values before showing the form and read them back afterwards. On load, the
''' form points its help provider at a compiled help file.
''' </summary>
Public Class frmMNLSimpleTemplate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Getters convert the control's value to Integer, so any fractional value is rounded.
    ''' </summary>
    Public Property Respondents() As Integer
        Get
            Return num_Respondents.Value
        End Get
        Set(ByVal Value As Integer)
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

    Public Property Alternatives() As Integer
        Get
            Return num_Alternatives.Value
        End Get
        Set(ByVal Value As Integer)
            num_Alternatives.Value = Value
        End Set
    End Property

    Private Sub frmMNLSimpleTemplate_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The help file name is appended directly to the returned install path, with no separator
        ' added.
        HelpProvider4Me.HelpNamespace = InstallInfo.GetPath(False) & "MExl.chm"
    End Sub
End Class
