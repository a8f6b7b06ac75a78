' Declarations whose work belongs to an open issue of its own. Each stands with the signature its
' callers use so that the add-in compiles; each body is replaced under the issue named beside it.

''' <summary>GE Create Template: simple form or interactive assistant (issue 9).</summary>
Public Class frmGESetupTemplate
    Inherits System.Windows.Forms.Form
    Public Sub New()
        Throw New NotImplementedException()
    End Sub
    Public ReadOnly Property bInterActiveAssistant() As Boolean
        Get
            Throw New NotImplementedException()
        End Get
    End Property
End Class

''' <summary>Resource Allocation Create Template: simple form or interactive assistant (issue 11).</summary>
Public Class frmReAllocTemplateMain
    Inherits System.Windows.Forms.Form
    Public Sub New()
        Throw New NotImplementedException()
    End Sub
    Public ReadOnly Property bInteractiveAssistant() As Boolean
        Get
            Throw New NotImplementedException()
        End Get
    End Property
End Class

''' <summary>Resource Allocation simple template options (issue 11).</summary>
Public Class frmReAllocSimpleTemplate
    Inherits System.Windows.Forms.Form
    Public Sub New()
        Throw New NotImplementedException()
    End Sub
    Public ReadOnly Property Segments() As Integer
        Get
            Throw New NotImplementedException()
        End Get
    End Property
    Public ReadOnly Property Effort() As Integer
        Get
            Throw New NotImplementedException()
        End Get
    End Property
    Public ReadOnly Property Outcome() As Integer
        Get
            Throw New NotImplementedException()
        End Get
    End Property
End Class

''' <summary>Customer Choice Create Template: simple form or interactive assistant (issue 12).</summary>
Public Class frmMNLTemplateMain
    Inherits System.Windows.Forms.Form
    Public Sub New()
        Throw New NotImplementedException()
    End Sub
    Public ReadOnly Property bInteractiveAssistant() As Boolean
        Get
            Throw New NotImplementedException()
        End Get
    End Property
End Class

''' <summary>Customer Choice interactive template assistant (issue 12).</summary>
Public Class frmMNLInteractiveTemplate
    Inherits System.Windows.Forms.Form
    Public Sub New()
        Throw New NotImplementedException()
    End Sub
    Public ReadOnly Property selOptions() As usrMNLTemplateOptions
        Get
            Throw New NotImplementedException()
        End Get
    End Property
    Public ReadOnly Property SelAlternative() As usrMNLTemplateAlternatives
        Get
            Throw New NotImplementedException()
        End Get
    End Property
End Class

''' <summary>Positioning Run Analysis and the interactive chart (issues 13 and 14).</summary>
Partial Public Class Connect
    Private Sub RunPositioning(ByVal bDemo As Boolean)
        Throw New NotImplementedException()
    End Sub
    Private Sub CalculateInnerProduct()
        Throw New NotImplementedException()
    End Sub
    Private Sub RecalculateInnerProduct(ByVal iProduct As Integer)
        Throw New NotImplementedException()
    End Sub
End Class

''' <summary>Adds a chart to a positioning map (issue 14).</summary>
Partial Public Class Positioning
    Public Sub AddNewChart(ByRef applicationObject As Object, ByVal conn As Connect, ByVal iChartType As Integer, ByVal bAttributes As Boolean, ByVal bPreferences As Boolean)
        Throw New NotImplementedException()
    End Sub
End Class

''' <summary>Message shown on the interactive positioning chart (issue 14).</summary>
Public Class frmPositioning2007Message
    Inherits System.Windows.Forms.Form
    Public Sub New()
        Throw New NotImplementedException()
    End Sub
End Class

''' <summary>The 3D map viewer (issues 13 and 14).</summary>
Public Class Main3DClass
    Public svdOut As Double()
    Public p1labels As String()
    Public p1x As Double()
    Public p1y As Double()
    Public p1z As Double()
    Public ns As Long
    Public np As Long
    Public nrw As Long
    Public nf As Long
    Public dblMinDisplayedAttr As Double
    Public dblMinDisplayedPref As Double
    Public variance As Double()
    Public attrmeans As Double()
    Public attrvar As Double()
    Public attrvarExpl As Double()
    Public segNames As String()
    Public prefmode As Integer
    Public prefXvals As Double()
    Public prefYvals As Double()
    Public prefZvals As Double()
    Public data As Double(,)
    Public prefSegs As Integer()
    Public Sub CreateWindow()
        Throw New NotImplementedException()
    End Sub
End Class

''' <summary>Run Segmentation (issue 15).</summary>
Partial Public Class Cluster
    Public Sub RunAnalysis(ByRef applicationObject As Object, ByVal bDemo As Boolean)
        Throw New NotImplementedException()
    End Sub
End Class

''' <summary>Run Classification options (issue 15).</summary>
Public Class frmClassify
    Inherits System.Windows.Forms.Form
    Public cbRespondents As System.Windows.Forms.CheckBox
    Public cbSaveChoices As System.Windows.Forms.CheckBox
    Public Sub New()
        Throw New NotImplementedException()
    End Sub
End Class

''' <summary>Picks the workbook that holds the classification data (issue 15).</summary>
Public Class frmClassifyChooser
    Inherits System.Windows.Forms.Form
    Public xlApp As Object
    Public lstWorkbooks As System.Windows.Forms.ListBox
    Public Sub New()
        Throw New NotImplementedException()
    End Sub
End Class

''' <summary>The user's answer to a poor regression fit (issue 15).</summary>
Public Enum enPoorFitOptions
    AbortWithNoOutput
    AbortWithOutputSoFar
    ReTry
    [Continue]
End Enum

''' <summary>Asks what to do when a regression fits poorly (issue 15).</summary>
Public Class frmRegressionPoorFitOptions
    Inherits System.Windows.Forms.Form
    Public Sub New()
        Throw New NotImplementedException()
    End Sub
    Public WriteOnly Property PoorFitFor() As String
        Set(ByVal value As String)
            Throw New NotImplementedException()
        End Set
    End Property
    Public ReadOnly Property PoorFitOption() As enPoorFitOptions
        Get
            Throw New NotImplementedException()
        End Get
    End Property
End Class

''' <summary>Latent-class model criterion; its values are what the wrapper takes (issue 16).</summary>
Public Enum ModelCriterion
    UseLogLikelihood
    UseAICCriterion
End Enum
