' Stand-in for the spreadsheet host's object model: the shared Office types (Microsoft.Office.Core):
' command bars (menus) and the fill/line/colour formats of chart parts. Nothing is drawn; the host
' program reads the controls to show them and calls CommandBarButton.Execute to click one.

Namespace Microsoft.Office.Core

    ''' <summary>
    ''' A small model of the Office command bar and shape-format types. Bars hold controls, and
    ''' adding, deleting or editing a control raises the shared Changed event. The fill, line, 3-D
    ''' and shadow format classes only store the values set on them and draw nothing.
    ''' </summary>
    Public Enum MsoControlType
        msoControlCustom = 0
        msoControlButton = 1
        msoControlEdit = 2
        msoControlDropdown = 3
        msoControlComboBox = 4
        msoControlPopup = 10
    End Enum

    Public Enum MsoButtonStyle
        msoButtonAutomatic = 0
        msoButtonIcon = 1
        msoButtonCaption = 2
        msoButtonIconAndCaption = 3
    End Enum

    Public Enum MsoButtonState
        msoButtonUp = 0
        msoButtonDown = -1
        msoButtonMixed = 2
    End Enum

    Public Enum MsoTriState
        msoTrue = -1
        msoFalse = 0
        msoCTrue = 1
        msoTriStateToggle = -3
        msoTriStateMixed = -2
    End Enum

    Public Enum MsoGradientStyle
        msoGradientHorizontal = 1
        msoGradientVertical = 2
        msoGradientDiagonalUp = 3
        msoGradientDiagonalDown = 4
        msoGradientFromCorner = 5
        msoGradientFromTitle = 6
        msoGradientFromCenter = 7
    End Enum

    Public Enum MsoLineStyle
        msoLineSingle = 1
        msoLineThinThin = 2
        msoLineThinThick = 3
        msoLineThickThin = 4
        msoLineThickBetweenThin = 5
    End Enum

    Public Enum MsoLineDashStyle
        msoLineSolid = 1
        msoLineSquareDot = 2
        msoLineRoundDot = 3
        msoLineDash = 4
        msoLineDashDot = 5
    End Enum

    Public Enum MsoTextOrientation
        msoTextOrientationHorizontal = 1
        msoTextOrientationUpward = 2
        msoTextOrientationDownward = 3
        msoTextOrientationVertical = 5
    End Enum

    Public Enum MsoScaleFrom
        msoScaleFromTopLeft = 0
        msoScaleFromMiddle = 1
        msoScaleFromBottomRight = 2
    End Enum

    Public Enum MsoThemeColorIndex
        msoNotThemeColor = 0
        msoThemeColorDark1 = 1
        msoThemeColorLight1 = 2
        msoThemeColorDark2 = 3
        msoThemeColorLight2 = 4
        msoThemeColorAccent1 = 5
        msoThemeColorAccent2 = 6
        msoThemeColorAccent3 = 7
        msoThemeColorAccent4 = 8
        msoThemeColorAccent5 = 9
        msoThemeColorAccent6 = 10
    End Enum

    Public Enum MsoPresetThreeDFormat
        msoThreeD1 = 1
        msoThreeD2 = 2
        msoThreeD3 = 3
    End Enum

    Public Enum MsoPresetLightingDirection
        msoLightingTopLeft = 1
        msoLightingTop = 2
        msoLightingTopRight = 3
    End Enum

    Public Enum MsoPresetMaterial
        msoMaterialMatte = 1
        msoMaterialPlastic = 2
        msoMaterialMetal = 3
        msoMaterialWireFrame = 4
    End Enum

    Public Enum MsoBarType
        msoBarTypeNormal = 0
        msoBarTypeMenuBar = 1
        msoBarTypePopup = 2
    End Enum

    ''' <summary>The host's command bars. "Worksheet Menu Bar" is the active menu bar; "Plot Area" and
    ''' "Cell" exist but start empty.</summary>
    Public Class CommandBars
        Implements IEnumerable
        Private ReadOnly _bars As New List(Of CommandBar)

        Public Sub New(Optional ByVal Parent As Object = Nothing)
            Me.Parent = Parent
            For Each n In New String() {"Worksheet Menu Bar", "Chart Menu Bar", "Standard", "Formatting", "Cell", "Plot Area"}
                Add(n)
            Next
        End Sub

        Public ReadOnly Property Parent As Object
        Public ReadOnly Property Application As Object
            Get
                Return Parent
            End Get
        End Property

        Public Function Add(Optional ByVal Name As Object = Nothing, Optional ByVal Position As Object = Nothing, Optional ByVal MenuBar As Object = Nothing, Optional ByVal Temporary As Object = Nothing) As CommandBar
            ' Position, MenuBar and Temporary are ignored here. In Office, Position places the bar
            ' and MenuBar makes it the active menu bar; here ActiveMenuBar stays the first bar.
            Dim b As New CommandBar(Me, If(Name Is Nothing OrElse TypeOf Name Is System.Reflection.Missing, "Custom " & (_bars.Count + 1), CStr(Name)), _bars.Count + 1)
            _bars.Add(b)
            Return b
        End Function

        Public ReadOnly Property ActiveMenuBar As CommandBar
            Get
                Return _bars(0)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _bars.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As CommandBar
            Get
                If TypeOf Index Is String Then
                    For Each b In _bars
                        If String.Equals(b.Name, CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return b
                    Next
                    Throw New ArgumentException("No command bar named '" & CStr(Index) & "'.")
                End If
                Return _bars(CInt(Index) - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _bars.GetEnumerator()
        End Function
    End Class

    Public Class CommandBar
        Friend Sub New(ByVal parent As CommandBars, ByVal name As String, ByVal index As Integer)
            Me.Parent = parent
            Me.Name = name
            Me.Index = index
            Controls = New CommandBarControls(Me)
        End Sub
        Public ReadOnly Property Parent As Object
        Public Property Name As String
        Public Property NameLocal As String
            Get
                Return Name
            End Get
            Set(value As String)
                Name = value
            End Set
        End Property
        Public ReadOnly Property Index As Integer
        Public ReadOnly Property Controls As CommandBarControls
        Public Property Visible As Boolean = True
        Public Property Enabled As Boolean = True
        ''' <summary>
        ''' Empty in this stub, so the bar stays in its collection, whereas Office removes a custom
        ''' bar on Delete.
        ''' </summary>
        Public Sub Delete()
        End Sub
    End Class

    ''' <summary>Controls of a bar or popup. Raises Changed when a control is added or deleted so a host
    ''' can rebuild its menu.</summary>
    Public Class CommandBarControls
        Implements IEnumerable
        Private ReadOnly _items As New List(Of CommandBarControl)

        ''' <summary>Raised (on the top-level bar's collection and each popup's) when controls change.</summary>
        Public Shared Event Changed As EventHandler

        Friend Sub New(ByVal parent As Object)
            Me.Parent = parent
        End Sub
        Public ReadOnly Property Parent As Object

        Friend Shared Sub RaiseChanged(ByVal sender As Object)
            RaiseEvent Changed(sender, EventArgs.Empty)
        End Sub

        Public Function Add(Optional ByVal Type As Object = Nothing, Optional ByVal Id As Object = Nothing, Optional ByVal Parameter As Object = Nothing, Optional ByVal Before As Object = Nothing, Optional ByVal Temporary As Object = Nothing) As CommandBarControl
            Dim t As MsoControlType = MsoControlType.msoControlButton
            If Type IsNot Nothing AndAlso Not TypeOf Type Is System.Reflection.Missing Then t = CType(CInt(Type), MsoControlType)
            Dim c As CommandBarControl
            ' Edit, drop-down and combo box types all become a CommandBarButton here, while Office
            ' returns a CommandBarComboBox for them. Id is only stored; Office uses it to add the
            ' matching built-in control.
            If t = MsoControlType.msoControlPopup Then c = New CommandBarPopup() Else c = New CommandBarButton()
            c._type = t
            c._owner = Me
            If Id IsNot Nothing AndAlso Not TypeOf Id Is System.Reflection.Missing Then c.Id = CInt(Id)
            If Parameter IsNot Nothing AndAlso Not TypeOf Parameter Is System.Reflection.Missing Then c.Parameter = CStr(Parameter)
            If Before IsNot Nothing AndAlso Not TypeOf Before Is System.Reflection.Missing Then
                _items.Insert(Math.Max(0, Math.Min(_items.Count, CInt(Before) - 1)), c)
            Else
                _items.Add(c)
            End If
            RaiseChanged(Me)
            Return c
        End Function

        Friend Sub Remove(ByVal c As CommandBarControl)
            _items.Remove(c)
            RaiseChanged(Me)
        End Sub

        Friend Function IndexOf(ByVal c As CommandBarControl) As Integer
            Return _items.IndexOf(c) + 1
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

        ''' <summary>By 1-based index or by caption; throws when there is no such control.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As CommandBarControl
            Get
                If TypeOf Index Is String Then
                    For Each c In _items
                        If String.Equals(c.Caption, CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return c
                    Next
                    Throw New ArgumentException("No control with caption '" & CStr(Index) & "'.")
                End If
                Dim i = CInt(Index)
                If i < 1 OrElse i > _items.Count Then Throw New ArgumentOutOfRangeException("Index")
                Return _items(i - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _items.ToList().GetEnumerator()
        End Function
    End Class

    Public MustInherit Class CommandBarControl
        Friend _type As MsoControlType
        Friend _owner As CommandBarControls
        Private _caption As String = ""
        Private _enabled As Boolean = True
        Private _visible As Boolean = True
        Private _beginGroup As Boolean

        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = value : CommandBarControls.RaiseChanged(Me)
            End Set
        End Property
        Public Property Tag As String = ""
        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value : CommandBarControls.RaiseChanged(Me)
            End Set
        End Property
        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value : CommandBarControls.RaiseChanged(Me)
            End Set
        End Property
        Public Property BeginGroup As Boolean
            Get
                Return _beginGroup
            End Get
            Set(value As Boolean)
                _beginGroup = value : CommandBarControls.RaiseChanged(Me)
            End Set
        End Property
        Public Property OnAction As String = ""
        Public Property TooltipText As String = ""
        Public Property DescriptionText As String = ""
        Public Property Parameter As String = ""
        Public Property HelpFile As String = ""
        Public Property HelpContextId As Integer
        Public Property Priority As Integer
        Public Property Id As Integer = 1
        Public ReadOnly Property Type As MsoControlType
            Get
                Return _type
            End Get
        End Property
        Public ReadOnly Property Parent As Object
            Get
                Return If(_owner Is Nothing, Nothing, _owner.Parent)
            End Get
        End Property
        Public ReadOnly Property Index As Integer
            Get
                Return If(_owner Is Nothing, 0, _owner.IndexOf(Me))
            End Get
        End Property
        ''' <summary>True once Delete was called.</summary>
        Public ReadOnly Property IsDeleted As Boolean
            Get
                Return _owner Is Nothing
            End Get
        End Property

        Public Sub Delete(Optional ByVal Temporary As Object = Nothing)
            If _owner IsNot Nothing Then
                Dim o = _owner
                _owner = Nothing
                o.Remove(Me)
            End If
        End Sub

        Public Overridable Sub Execute()
        End Sub

        ''' <summary>
        ''' Empty in this stub; Office moves the keyboard focus to the control.
        ''' </summary>
        Public Sub SetFocus()
        End Sub
    End Class

    Public Delegate Sub _CommandBarButtonEvents_ClickEventHandler(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)

    Public Class CommandBarButton
        Inherits CommandBarControl
        Public Property Style As MsoButtonStyle = MsoButtonStyle.msoButtonAutomatic
        Public Property FaceId As Integer
        Public Property State As MsoButtonState = MsoButtonState.msoButtonUp
        Public Property ShortcutText As String = ""

        Public Event Click As _CommandBarButtonEvents_ClickEventHandler

        ''' <summary>Clicks the button, as the host does: raises Click(Me, CancelDefault).</summary>
        Public Overrides Sub Execute()
            ' Only Click is raised and CancelDefault is discarded. The OnAction macro is never
            ' run, unlike Office, where Execute runs it.
            Dim cancel As Boolean = False
            RaiseEvent Click(Me, cancel)
        End Sub
    End Class

    Public Class CommandBarPopup
        Inherits CommandBarControl
        Public Sub New()
            Controls = New CommandBarControls(Me)
        End Sub
        Public ReadOnly Property Controls As CommandBarControls
        Public ReadOnly Property CommandBar As CommandBar
            Get
                ' Always Nothing in this stub, while Office returns the command bar that holds the
                ' popup's menu.
                Return Nothing
            End Get
        End Property
    End Class

    Public Class ColorFormat
        Public Property RGB As Integer
        Public Property TintAndShade As Single
        Public Property ObjectThemeColor As MsoThemeColorIndex
        Public Property SchemeColor As Integer
        Public Property Brightness As Single
    End Class

    Public Class FillFormat
        Public ReadOnly Property ForeColor As New ColorFormat
        Public ReadOnly Property BackColor As New ColorFormat
        Public Property Visible As MsoTriState = MsoTriState.msoTrue
        Public Property Transparency As Single
        Public Property GradientStyle As MsoGradientStyle
        Public Property PictureFile As String
        Public Sub Solid()
            GradientStyle = 0
        End Sub
        Public Sub TwoColorGradient(ByVal Style As MsoGradientStyle, ByVal [Variant] As Integer)
            ' Variant is ignored here, though Office uses it to choose the gradient variant.
            GradientStyle = Style
        End Sub
        Public Sub UserPicture(ByVal PictureFile As String)
            ' Only the path is kept and no picture is loaded, so a missing file raises no error
            ' here as it would in Office.
            Me.PictureFile = PictureFile
        End Sub
    End Class

    Public Class LineFormat
        Public ReadOnly Property ForeColor As New ColorFormat
        Public ReadOnly Property BackColor As New ColorFormat
        Public Property Style As MsoLineStyle = MsoLineStyle.msoLineSingle
        Public Property DashStyle As MsoLineDashStyle = MsoLineDashStyle.msoLineSolid
        Public Property Visible As MsoTriState = MsoTriState.msoTrue
        Public Property Weight As Single = 0.75F
        Public Property Transparency As Single
    End Class

    Public Class ThreeDFormat
        Public ReadOnly Property ExtrusionColor As New ColorFormat
        Public Property Visible As MsoTriState
        Public Property Depth As Single
        Public Property PresetLightingDirection As MsoPresetLightingDirection
        Public Property PresetMaterial As MsoPresetMaterial
        Public Property PresetThreeDFormat As MsoPresetThreeDFormat
        Public Sub SetThreeDFormat(ByVal PresetThreeDFormat As MsoPresetThreeDFormat)
            Me.PresetThreeDFormat = PresetThreeDFormat
            Visible = MsoTriState.msoTrue
        End Sub
    End Class

    Public Class ShadowFormat
        Public ReadOnly Property ForeColor As New ColorFormat
        Public Property Visible As MsoTriState
        Public Property OffsetX As Single
        Public Property OffsetY As Single
    End Class

End Namespace
