' Stand-in for the spreadsheet host's object model: chart sheets and their parts (Chart, Series,
' Axis, titles, plot/chart area, legend, shapes) of Microsoft.Office.Interop.Excel. Charts record
' what the code sets (type, title, series names/values/categories) and are not drawn.
Imports System.Globalization
Imports Microsoft.Office.Core

Namespace Microsoft.Office.Interop.Excel

    ''' <summary>
    ''' Keeps chart sheets and their parts as plain in-memory records for code written against the
    ''' spreadsheet object model; nothing is drawn. Chart owns its series list, which SetSourceData,
    ''' SeriesCollection and Series.Delete all edit, and the legend's entry count follows that list.
    ''' Axes are created on first request and cached per type and group. Series store the Range,
    ''' array or text they were given and read cells only when values are asked for. The host fires
    ''' the chart events through the Raise methods.
    ''' </summary>
    Public Delegate Sub ChartEvents_ActivateEventHandler()
    Public Delegate Sub ChartEvents_DeactivateEventHandler()
    Public Delegate Sub ChartEvents_ResizeEventHandler()
    Public Delegate Sub ChartEvents_MouseDownEventHandler(ByVal Button As Integer, ByVal Shift As Integer, ByVal x As Integer, ByVal y As Integer)
    Public Delegate Sub ChartEvents_MouseUpEventHandler(ByVal Button As Integer, ByVal Shift As Integer, ByVal x As Integer, ByVal y As Integer)
    Public Delegate Sub ChartEvents_BeforeRightClickEventHandler(ByRef Cancel As Boolean)
    Public Delegate Sub ChartEvents_BeforeDoubleClickEventHandler(ByVal ElementID As Integer, ByVal Arg1 As Integer, ByVal Arg2 As Integer, ByRef Cancel As Boolean)

    ''' <summary>A chart sheet. The host can raise its events with RaiseActivate / RaiseDeactivate /
    ''' RaiseResize / RaiseMouseDown / RaiseBeforeRightClick.</summary>
    Public Class Chart
        Private ReadOnly _wb As Workbook
        Private _name As String
        Friend ReadOnly _series As New List(Of Series)

        Public Event ActivateEvent As ChartEvents_ActivateEventHandler
        Public Event Deactivate As ChartEvents_DeactivateEventHandler
        Public Event Resize As ChartEvents_ResizeEventHandler
        Public Event MouseDown As ChartEvents_MouseDownEventHandler
        Public Event MouseUp As ChartEvents_MouseUpEventHandler
        Public Event BeforeRightClick As ChartEvents_BeforeRightClickEventHandler
        Public Event BeforeDoubleClick As ChartEvents_BeforeDoubleClickEventHandler

        Friend Sub New(wb As Workbook, name As String)
            _wb = wb : _name = name
            Shapes = New Shapes(Me)
        End Sub

        Public Sub RaiseActivate()
            RaiseEvent ActivateEvent()
        End Sub
        Public Sub RaiseDeactivate()
            RaiseEvent Deactivate()
        End Sub
        Public Sub RaiseResize()
            RaiseEvent Resize()
        End Sub
        Public Sub RaiseMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal x As Integer, ByVal y As Integer)
            RaiseEvent MouseDown(Button, Shift, x, y)
        End Sub
        Public Sub RaiseMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal x As Integer, ByVal y As Integer)
            RaiseEvent MouseUp(Button, Shift, x, y)
        End Sub
        Public Function RaiseBeforeRightClick() As Boolean
            Dim cancel = False
            RaiseEvent BeforeRightClick(cancel)
            Return cancel
        End Function
        Public Function RaiseBeforeDoubleClick(ByVal ElementID As Integer, ByVal Arg1 As Integer, ByVal Arg2 As Integer) As Boolean
            Dim cancel = False
            RaiseEvent BeforeDoubleClick(ElementID, Arg1, Arg2, cancel)
            Return cancel
        End Function

        Public ReadOnly Property Application As Application
            Get
                Return _wb.Application
            End Get
        End Property
        Public ReadOnly Property Parent As Object
            Get
                Return _wb
            End Get
        End Property
        Public Property Name As String
            Get
                Return _name
            End Get
            Set(value As String)
                If _wb.NameTaken(value, Me) Then Throw New System.Runtime.InteropServices.COMException("That name is already taken.")
                _name = value
                _wb.Application.OnStructureChanged()
            End Set
        End Property
        Public ReadOnly Property Index As Integer
            Get
                Return _wb._items.IndexOf(Me) + 1
            End Get
        End Property
        Public Property Visible As Object = XlSheetVisibility.xlSheetVisible
        Public Property ChartType As Object = XlChartType.xlColumnClustered
        Public Property HasTitle As Object = False
        Public Property HasLegend As Object = True
        Public Property HasDataTable As Object = False
        Public Property SizeWithWindow As Object = False
        Public Property PlotBy As Object = XlRowCol.xlColumns
        Public Property BarShape As Object = 0
        Public Property ProtectContents As Object = False
        Public ReadOnly Property ChartTitle As New ChartTitle()
        Public ReadOnly Property PlotArea As New PlotArea(280, 200)
        Public ReadOnly Property ChartArea As New ChartArea()
        Public ReadOnly Property Walls As New Walls()
        Public ReadOnly Property Floor As New Walls()
        Public ReadOnly Property Legend As New Legend(Me)
        Public ReadOnly Property Shapes As Shapes
        Private ReadOnly _axes As New Dictionary(Of String, Axis)

        Public Function SeriesCollection(Optional ByVal Index As Object = Nothing) As Object
            Dim sc As New SeriesCollection(Me)
            If IsMissing(Index) Then Return sc
            Return sc.Item(Index)
        End Function

        ''' <summary>
        ''' With no Type this gives a List of only the axes already requested, unlike Excel, which
        ''' gives an Axes collection of every axis on the chart.
        ''' </summary>
        Public Function Axes(Optional ByVal Type As Object = Nothing, Optional ByVal AxisGroup As Object = Nothing) As Object
            Dim t = If(IsMissing(Type), 0, CInt(Type)), g = If(IsMissing(AxisGroup), 1, CInt(AxisGroup))
            If t = 0 Then Return _axes.Values.ToList()
            Dim k = t & "/" & g
            Dim ax As Axis = Nothing
            If Not _axes.TryGetValue(k, ax) Then ax = New Axis(t, g) : _axes(k) = ax
            Return ax
        End Function

        ''' <summary>
        ''' Gives True for any axis and ignores both arguments, unlike Excel, which reports whether
        ''' that axis is shown.
        ''' </summary>
        Public Function HasAxis(Optional ByVal Index1 As Object = Nothing, Optional ByVal Index2 As Object = Nothing) As Object
            Return True
        End Function

        ''' <summary>One series per row or column of Source (by PlotBy, or the longer side); a first
        ''' text row/column gives the series names/categories.</summary>
        Public Sub SetSourceData(ByVal Source As Range, Optional ByVal PlotBy As Object = Nothing)
            _series.Clear()
            Dim a = Source.Clamp(Source._areas(0))
            Dim nr = a.R2 - a.R1 + 1, nc = a.C2 - a.C1 + 1
            Dim byRows As Boolean
            If IsMissing(PlotBy) Then byRows = nc > nr Else byRows = CInt(PlotBy) = XlRowCol.xlRows
            Me.PlotBy = If(byRows, XlRowCol.xlRows, XlRowCol.xlColumns)
            Dim ws = Source.Worksheet
            Dim isText = Function(r As Integer, c As Integer) As Boolean
                             Dim v = ReadCell(ws, r, c, False)
                             Return v Is Nothing OrElse TypeOf v Is String
                         End Function
            ' Header row/column: all text (top-left may be empty) while the data part has numbers.
            Dim hasHeadRow = nr > 1 AndAlso Enumerable.Range(a.C1, nc).All(Function(c) isText(a.R1, c)) AndAlso Enumerable.Range(a.C1, nc).Any(Function(c) Not isText(a.R2, c))
            Dim hasHeadCol = nc > 1 AndAlso Enumerable.Range(a.R1, nr).All(Function(r) isText(r, a.C1)) AndAlso Enumerable.Range(a.R1, nr).Any(Function(r) Not isText(r, a.C2))
            Dim r0 = a.R1 + If(hasHeadRow, 1, 0), c0 = a.C1 + If(hasHeadCol, 1, 0)
            If byRows Then
                For r = r0 To a.R2
                    Dim s As New Series(Me)
                    s._values = New Range(ws, New Area(r, c0, r, a.C2))
                    If hasHeadCol Then s._name = New Range(ws, New Area(r, a.C1, r, a.C1))
                    If hasHeadRow Then s._xvalues = New Range(ws, New Area(a.R1, c0, a.R1, a.C2))
                    If s._name Is Nothing Then s._name = "Series" & (_series.Count + 1)
                    _series.Add(s)
                Next
            Else
                For c = c0 To a.C2
                    Dim s As New Series(Me)
                    s._values = New Range(ws, New Area(r0, c, a.R2, c))
                    If hasHeadRow Then s._name = New Range(ws, New Area(a.R1, c, a.R1, c))
                    If hasHeadCol Then s._xvalues = New Range(ws, New Area(r0, a.C1, a.R2, a.C1))
                    If s._name Is Nothing Then s._name = "Series" & (_series.Count + 1)
                    _series.Add(s)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Format, CategoryLabels, SeriesLabels and ExtraTitle are ignored here, while Excel
        ''' applies them to the chart it builds.
        ''' </summary>
        Public Sub ChartWizard(Optional ByVal Source As Object = Nothing, Optional ByVal Gallery As Object = Nothing, Optional ByVal Format As Object = Nothing, Optional ByVal PlotBy As Object = Nothing, Optional ByVal CategoryLabels As Object = Nothing, Optional ByVal SeriesLabels As Object = Nothing, Optional ByVal HasLegend As Object = Nothing, Optional ByVal Title As Object = Nothing, Optional ByVal CategoryTitle As Object = Nothing, Optional ByVal ValueTitle As Object = Nothing, Optional ByVal ExtraTitle As Object = Nothing)
            If TypeOf Source Is Range Then SetSourceData(DirectCast(Source, Range), PlotBy)
            If Not IsMissing(Gallery) Then ChartType = Gallery
            If Not IsMissing(HasLegend) Then Me.HasLegend = HasLegend
            If Not IsMissing(Title) Then Me.HasTitle = True : ChartTitle.Text = Title
            If Not IsMissing(CategoryTitle) Then CType(Axes(XlAxisType.xlCategory), Axis).HasTitle = True : CType(Axes(XlAxisType.xlCategory), Axis).AxisTitle.Text = CategoryTitle
            If Not IsMissing(ValueTitle) Then CType(Axes(XlAxisType.xlValue), Axis).HasTitle = True : CType(Axes(XlAxisType.xlValue), Axis).AxisTitle.Text = ValueTitle
        End Sub

        ''' <summary>As a new sheet: renames this chart in place (the same object stays in use).</summary>
        Public Function Location(ByVal Where As XlChartLocation, Optional ByVal Name As Object = Nothing) As Chart
            ' Asking for xlLocationAsObject leaves the chart as it is, unlike Excel, which moves
            ' it onto the named worksheet as an embedded chart and returns that new chart object.
            If Not IsMissing(Name) AndAlso CStr(Name) <> "" AndAlso Where <> XlChartLocation.xlLocationAsObject Then
                If Not String.Equals(_name, CStr(Name), StringComparison.OrdinalIgnoreCase) Then
                    Dim other = _wb._items.FirstOrDefault(Function(o) o IsNot Me AndAlso String.Equals(_wb.SheetNameOf(o), CStr(Name), StringComparison.OrdinalIgnoreCase))
                    If other IsNot Nothing AndAlso TypeOf other Is Chart Then _wb.RemoveItem(other)
                End If
                Me.Name = CStr(Name)
            End If
            Return Me
        End Function

        ''' <summary>
        ''' Every argument is ignored and each series only gets HasDataLabels = True, unlike Excel,
        ''' which also applies the label type and the Show options.
        ''' </summary>
        Public Sub ApplyDataLabels(Optional ByVal Type As Object = Nothing, Optional ByVal LegendKey As Object = Nothing, Optional ByVal AutoText As Object = Nothing, Optional ByVal HasLeaderLines As Object = Nothing, Optional ByVal ShowSeriesName As Object = Nothing, Optional ByVal ShowCategoryName As Object = Nothing, Optional ByVal ShowValue As Object = Nothing, Optional ByVal ShowPercentage As Object = Nothing, Optional ByVal ShowBubbleSize As Object = Nothing, Optional ByVal Separator As Object = Nothing)
            For Each s In _series
                s.HasDataLabels = True
            Next
        End Sub
        ''' <summary>
        ''' TypeName is ignored; only ChartType changes.
        ''' </summary>
        Public Sub ApplyCustomType(ByVal ChartType As Object, Optional ByVal TypeName As Object = Nothing)
            Me.ChartType = ChartType
        End Sub
        ''' <summary>
        ''' Empty body: no element is added or changed, unlike Excel, where SetElement turns the
        ''' named title, legend, axis or label on or off.
        ''' </summary>
        Public Sub SetElement(ByVal Element As Object)
        End Sub
        ''' <summary>Hit-tests the pixel (x, y): a series point within 3 px gives xlSeries with the series
        ''' and point index (the nearest; the top-most, last series on a tie), else the plot area, the
        ''' chart area or nothing. A point goes to pixels as the chart handler's click goes back: axis
        ''' scale over PlotArea.Inside*, offset by ChartArea.Left/Top, in points, times the window zoom,
        ''' over the screen's points per pixel (72 / dpi).</summary>
        Public Sub GetChartElement(ByVal x As Integer, ByVal y As Integer, ByRef ElementID As Integer, ByRef Arg1 As Integer, ByRef Arg2 As Integer)
            ElementID = XlChartItem.xlNothing : Arg1 = 0 : Arg2 = 0
            Dim dpi As Single
            Using g = System.Drawing.Graphics.FromHwnd(IntPtr.Zero)
                dpi = g.DpiX
            End Using
            Dim scale = CDbl(_wb.Application.ActiveWindow.Zoom) / 100 / (72.0 / dpi)
            Dim ax = CType(Axes(XlAxisType.xlCategory), Axis), ay = CType(Axes(XlAxisType.xlValue), Axis)
            Dim x0 = CDbl(ax.MinimumScale), x1 = CDbl(ax.MaximumScale), y0 = CDbl(ay.MinimumScale), y1 = CDbl(ay.MaximumScale)
            Dim left = CDbl(PlotArea.InsideLeft) + CDbl(ChartArea.Left), top = CDbl(PlotArea.InsideTop) + CDbl(ChartArea.Top)
            Dim w = CDbl(PlotArea.InsideWidth), h = CDbl(PlotArea.InsideHeight)
            Dim best = 3.0
            For si = _series.Count To 1 Step -1
                Dim ys = TryCast(_series(si - 1).Values, Array), xs = TryCast(_series(si - 1).XValues, Array)
                If ys Is Nothing Then Continue For
                For k = 1 To ys.Length
                    Dim yv = ys.GetValue(ys.GetLowerBound(0) + k - 1)
                    Dim xv As Object = k
                    If xs IsNot Nothing AndAlso k <= xs.Length Then xv = xs.GetValue(xs.GetLowerBound(0) + k - 1)
                    If yv Is Nothing OrElse xv Is Nothing OrElse Not IsNumeric(yv) OrElse Not IsNumeric(xv) Then Continue For
                    Dim px = (left + (CDbl(xv) - x0) / (x1 - x0) * w) * scale
                    Dim py = (top + (1 - (CDbl(yv) - y0) / (y1 - y0)) * h) * scale
                    Dim d = Math.Sqrt((px - x) ^ 2 + (py - y) ^ 2)
                    If d < best OrElse (d = best AndAlso ElementID <> XlChartItem.xlSeries) Then
                        ElementID = XlChartItem.xlSeries : Arg1 = si : Arg2 = k : best = d
                    End If
                Next
            Next
            If ElementID = XlChartItem.xlSeries Then Return
            Dim ptX = x / scale, ptY = y / scale
            If ptX >= left AndAlso ptX <= left + w AndAlso ptY >= top AndAlso ptY <= top + h Then
                ElementID = XlChartItem.xlPlotArea
            ElseIf ptX >= CDbl(ChartArea.Left) AndAlso ptX <= CDbl(ChartArea.Left) + CDbl(ChartArea.Width) AndAlso ptY >= CDbl(ChartArea.Top) AndAlso ptY <= CDbl(ChartArea.Top) + CDbl(ChartArea.Height) Then
                ElementID = XlChartItem.xlChartArea
            End If
        End Sub

        Public Sub Activate()
            _wb.ActivateItem(Me)
        End Sub
        Public Sub [Select](Optional ByVal Replace As Object = Nothing)
            _wb.ActivateItem(Me)
        End Sub
        Public Sub Delete()
            _wb.RemoveItem(Me)
        End Sub
        Public Sub Move(Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing)
            _wb.MoveItem(Me, Before, After)
        End Sub
        ''' <summary>
        ''' Refresh, Protect and Unprotect do nothing here; ProtectContents stays False after
        ''' Protect, unlike Excel, where it becomes True.
        ''' </summary>
        Public Sub Refresh()
        End Sub
        Public Sub Protect(Optional ByVal Password As Object = Nothing, Optional ByVal DrawingObjects As Object = Nothing, Optional ByVal Contents As Object = Nothing)
        End Sub
        Public Sub Unprotect(Optional ByVal Password As Object = Nothing)
        End Sub
    End Class

    Public Class SeriesCollection
        Implements IEnumerable
        Private ReadOnly _c As Chart
        Friend Sub New(c As Chart)
            _c = c
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return _c._series.Count
            End Get
        End Property
        ''' <summary>By 1-based index or by name; throws when missing.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As Series
            Get
                If TypeOf Index Is String Then
                    Dim s = _c._series.FirstOrDefault(Function(x) String.Equals(x.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                    If s Is Nothing Then Throw New ArgumentException("No series named '" & CStr(Index) & "'.")
                    Return s
                End If
                Dim i = CInt(Index)
                If i < 1 OrElse i > _c._series.Count Then Throw New System.Runtime.InteropServices.COMException("Invalid series index " & i & ".")
                Return _c._series(i - 1)
            End Get
        End Property
        Public Function NewSeries() As Series
            Dim s As New Series(_c)
            s._name = "Series" & (_c._series.Count + 1)
            _c._series.Add(s)
            Return s
        End Function
        ''' <summary>
        ''' Rowcol, SeriesLabels, CategoryLabels and Replace are ignored, and the whole Source
        ''' becomes the values of one new series. Excel instead splits a multi-row or multi-column
        ''' range into one series per row or column.
        ''' </summary>
        Public Function Add(ByVal Source As Object, Optional ByVal Rowcol As Object = Nothing, Optional ByVal SeriesLabels As Object = Nothing, Optional ByVal CategoryLabels As Object = Nothing, Optional ByVal Replace As Object = Nothing) As Series
            Dim s = NewSeries()
            s.Values = Source
            Return s
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _c._series.ToList().GetEnumerator()
        End Function
    End Class

    ''' <summary>A chart series. Name/Values/XValues take a Range, a formula string ("='Sheet'!R1C7:R2C7",
    ''' relative R1C1 taken from A1, "=Sheet!$C$5:$C$9", "=""text"""), an array or a value.</summary>
    Public Class Series
        Private ReadOnly _c As Chart
        Friend _name As Object, _values As Object, _xvalues As Object, _bubble As Object
        Friend Sub New(c As Chart)
            _c = c
        End Sub
        Public ReadOnly Property Parent As Object
            Get
                Return _c
            End Get
        End Property
        Public ReadOnly Property Application As Application
            Get
                Return _c.Application
            End Get
        End Property

        Private Function Resolve(v As Object, forName As Boolean) As Object
            If TypeOf v Is String Then
                Dim s = CStr(v).Trim()
                If Not s.StartsWith("=") Then
                    If forName Then Return s
                    Return ParseList(s)
                End If
                Dim body = s.Substring(1).Trim()
                If body.StartsWith("""") AndAlso body.EndsWith("""") AndAlso body.Length >= 2 Then Return body.Substring(1, body.Length - 2).Replace("""""", """")
                If body.StartsWith("{") Then Return ParseList(body.Trim("{"c, "}"c))
                Dim ws = TryCast(_c.Application.ActiveSheet, Worksheet)
                Dim wb = DirectCast(_c.Parent, Workbook)
                Dim host = If(ws, TryCast(wb._items.FirstOrDefault(Function(o) TypeOf o Is Worksheet), Worksheet))
                Dim r = host.ParseRef(body, 1, 1)
                If r Is Nothing Then Throw New System.Runtime.InteropServices.COMException("Invalid series reference '" & s & "'.")
                Return r
            End If
            Return v
        End Function

        Private Shared Function ParseList(s As String) As Object
            Dim parts = s.Split(","c)
            Dim res(parts.Length - 1) As Object
            For i = 0 To parts.Length - 1
                Dim d As Double
                res(i) = If(Double.TryParse(parts(i).Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, d), CObj(d), parts(i).Trim().Trim(""""c))
            Next
            Return res
        End Function

        Private Shared Function Flatten(v As Object) As Object
            Dim r = TryCast(v, Range)
            If r IsNot Nothing Then
                Dim l As New List(Of Object)
                For Each x In r._areas
                    For rr = x.R1 To x.R2
                        For cc = x.C1 To x.C2
                            l.Add(ReadCell(r.Worksheet, rr, cc, False))
                        Next
                    Next
                Next
                Dim arr = CType(Array.CreateInstance(GetType(Object), New Integer() {l.Count}, New Integer() {1}), Object())
                For i = 0 To l.Count - 1
                    arr.SetValue(l(i), i + 1)
                Next
                Return arr
            End If
            Return v
        End Function

        Public Property Name As String
            Get
                Dim r = TryCast(_name, Range)
                If r IsNot Nothing Then Return Convert.ToString(ReadCell(r.Worksheet, r.Row, r.Column, False))
                Return Convert.ToString(_name)
            End Get
            Set(v As String)
                _name = Resolve(v, True)
            End Set
        End Property
        ''' <summary>Values as a 1-based array (read), the source as set (ValuesSource).</summary>
        Public Property Values As Object
            Get
                Return Flatten(_values)
            End Get
            Set(v As Object)
                _values = Resolve(v, False)
            End Set
        End Property
        Public Property XValues As Object
            Get
                Return Flatten(_xvalues)
            End Get
            Set(v As Object)
                _xvalues = Resolve(v, False)
            End Set
        End Property
        Public Property BubbleSizes As Object
            Get
                Return Flatten(_bubble)
            End Get
            Set(v As Object)
                _bubble = Resolve(v, False)
            End Set
        End Property
        ''' <summary>What Values/XValues were set to (a Range or an array), for a host that draws.</summary>
        Public ReadOnly Property ValuesSource As Object
            Get
                Return _values
            End Get
        End Property
        Public ReadOnly Property XValuesSource As Object
            Get
                Return _xvalues
            End Get
        End Property

        Private Shared Function Ref(o As Object) As String
            Dim r = TryCast(o, Range)
            If r Is Nothing Then Return If(o Is Nothing, "", If(TypeOf o Is String, """" & CStr(o) & """", ""))
            Return QuoteSheet(r.Worksheet.Name) & "!" & r.Address()
        End Function
        Public Property Formula As String
            Get
                Return "=SERIES(" & Ref(_name) & "," & Ref(_xvalues) & "," & Ref(_values) & "," & (_c._series.IndexOf(Me) + 1) & ")"
            End Get
            Set(value As String)
            End Set
        End Property
        Public Property FormulaLocal As String
            Get
                Return Formula
            End Get
            Set(value As String)
            End Set
        End Property

        Public Property ChartType As Object = Nothing
        Public Property AxisGroup As Object = XlAxisGroup.xlPrimary
        Public Property MarkerStyle As Object = XlMarkerStyle.xlMarkerStyleAutomatic
        Public Property MarkerSize As Object = 5
        Public Property MarkerBackgroundColorIndex As Object = XlColorIndex.xlColorIndexAutomatic
        Public Property MarkerForegroundColorIndex As Object = XlColorIndex.xlColorIndexAutomatic
        Public Property MarkerBackgroundColor As Object = 0
        Public Property MarkerForegroundColor As Object = 0
        Public Property Smooth As Object = False
        Public Property Shadow As Object = False
        Public Property HasDataLabels As Object = False
        Public Property PlotOrder As Object = 1
        Public Property Explosion As Object = 0
        Public Property Has3DEffect As Object = False
        Public Property Type As Object = 0
        Public ReadOnly Property Border As New Border()
        Public ReadOnly Property Interior As New Interior()
        Public ReadOnly Property Fill As New ChartFillFormat()
        Public ReadOnly Property Format As New ChartFormat()
        ''' <summary>
        ''' Each read returns a new DataLabel, so settings made through it are not kept. Excel
        ''' returns the series' own labels.
        ''' </summary>
        Public ReadOnly Property DataLabels(Optional ByVal Index As Object = Nothing) As Object
            Get
                Return New DataLabel()
            End Get
        End Property
        Private ReadOnly _points As New Dictionary(Of Integer, Point)
        Public Function Points(Optional ByVal Index As Object = Nothing) As Object
            If IsMissing(Index) Then Return _points.Values.ToList()
            Dim i = CInt(Index)
            Dim p As Point = Nothing
            If Not _points.TryGetValue(i, p) Then p = New Point() : _points(i) = p
            Return p
        End Function
        Public Sub Delete()
            _c._series.Remove(Me)
        End Sub
        Public Sub [Select]()
        End Sub
        Public Sub ApplyDataLabels(Optional ByVal Type As Object = Nothing, Optional ByVal LegendKey As Object = Nothing, Optional ByVal AutoText As Object = Nothing, Optional ByVal HasLeaderLines As Object = Nothing, Optional ByVal ShowSeriesName As Object = Nothing, Optional ByVal ShowCategoryName As Object = Nothing, Optional ByVal ShowValue As Object = Nothing, Optional ByVal ShowPercentage As Object = Nothing, Optional ByVal ShowBubbleSize As Object = Nothing, Optional ByVal Separator As Object = Nothing)
            HasDataLabels = True
        End Sub
    End Class

    Public Class Point
        Public Property HasDataLabel As Object = False
        Public ReadOnly Property DataLabel As New DataLabel()
        Public ReadOnly Property Border As New Border()
        Public ReadOnly Property Interior As New Interior()
        Public ReadOnly Property Format As New ChartFormat()
        Public Property MarkerStyle As Object = XlMarkerStyle.xlMarkerStyleAutomatic
        Public Property MarkerSize As Object = 5
        Public Property MarkerBackgroundColorIndex As Object = XlColorIndex.xlColorIndexAutomatic
        Public Property MarkerForegroundColorIndex As Object = XlColorIndex.xlColorIndexAutomatic
        Public Sub ApplyDataLabels(Optional ByVal Type As Object = Nothing, Optional ByVal LegendKey As Object = Nothing, Optional ByVal AutoText As Object = Nothing, Optional ByVal HasLeaderLines As Object = Nothing, Optional ByVal ShowSeriesName As Object = Nothing, Optional ByVal ShowCategoryName As Object = Nothing, Optional ByVal ShowValue As Object = Nothing, Optional ByVal ShowPercentage As Object = Nothing, Optional ByVal ShowBubbleSize As Object = Nothing, Optional ByVal Separator As Object = Nothing)
            HasDataLabel = True
        End Sub
        ''' <summary>
        ''' Point.Delete, DataLabel.Delete, ChartTitle.Delete, Axis.Delete and LegendEntry.Delete
        ''' have empty bodies and remove nothing. In Excel, ChartTitle.Delete also sets the chart's
        ''' HasTitle to False.
        ''' </summary>
        Public Sub Delete()
        End Sub
    End Class

    Public Class DataLabel
        Public Property Text As Object = ""
        Public Property Caption As Object = ""
        Public Property ShowValue As Object = True
        Public Property Position As Object = 0
        Public Property NumberFormat As Object = "General"
        Public ReadOnly Property Font As New Font()
        Public ReadOnly Property Characters As New Characters()
        Public Sub Delete()
        End Sub
    End Class

    Public Class ChartTitle
        Public Property Text As Object
            Get
                Return Characters.Text
            End Get
            Set(v As Object)
                Characters.Text = v
            End Set
        End Property
        Public Property Caption As Object
            Get
                Return Text
            End Get
            Set(v As Object)
                Text = v
            End Set
        End Property
        Public ReadOnly Property Characters As New Characters()
        Public ReadOnly Property Font As New Font()
        Public ReadOnly Property Border As New Border()
        Public ReadOnly Property Interior As New Interior()
        Public Property Orientation As Object = XlOrientation.xlHorizontal
        Public Property Left As Object = 0.0
        Public Property Top As Object = 0.0
        Public Property AutoScaleFont As Object = True
        Public Property HorizontalAlignment As Object = XlHAlign.xlHAlignCenter
        Public Property VerticalAlignment As Object = XlVAlign.xlVAlignCenter
        Public Sub Delete()
        End Sub
    End Class

    Public Class AxisTitle
        Inherits ChartTitle
    End Class

    Public Class TickLabels
        Public Property NumberFormat As Object = "General"
        Public Property Orientation As Object = XlOrientation.xlHorizontal
        Public ReadOnly Property Font As New Font()
        Public Property Offset As Object = 100
    End Class

    Public Class Axis
        Friend Sub New(t As Integer, g As Integer)
            Type = t : AxisGroup = g
        End Sub
        Public ReadOnly Property Type As Integer
        Public ReadOnly Property AxisGroup As Integer
        Public Property HasTitle As Object = False
        Private ReadOnly _title As New AxisTitle()
        Public ReadOnly Property AxisTitle As AxisTitle
            Get
                Return _title
            End Get
        End Property
        Public Property MinimumScale As Object = 0.0
        Public Property MaximumScale As Object = 100.0
        Public Property MinimumScaleIsAuto As Object = True
        Public Property MaximumScaleIsAuto As Object = True
        Public Property MajorUnit As Object = 10.0
        Public Property MinorUnit As Object = 2.0
        Public Property MajorUnitIsAuto As Object = True
        Public Property MinorUnitIsAuto As Object = True
        Public Property HasMajorGridlines As Object = False
        Public Property HasMinorGridlines As Object = False
        Public Property TickLabelPosition As Object = XlTickLabelPosition.xlTickLabelPositionNextToAxis
        Public Property Crosses As Object = XlAxisCrosses.xlAxisCrossesAutomatic
        Public Property CrossesAt As Object = 0.0
        Public Property DisplayUnit As Object = 0
        Public Property ScaleType As Object = XlScaleType.xlScaleLinear
        Public Property CategoryType As Object = XlCategoryType.xlAutomaticScale
        Public Property MajorTickMark As Object = XlTickMark.xlTickMarkOutside
        Public Property MinorTickMark As Object = XlTickMark.xlTickMarkNone
        Public Property ReversePlotOrder As Object = False
        Public Property TickLabelSpacing As Object = 1
        Public Property TickMarkSpacing As Object = 1
        Public Property AxisBetweenCategories As Object = True
        Public Property CategoryNames As Object = Nothing
        Public ReadOnly Property TickLabels As New TickLabels()
        Public ReadOnly Property Border As New Border()
        Public ReadOnly Property MajorGridlines As New Gridlines()
        Public ReadOnly Property MinorGridlines As New Gridlines()
        Public ReadOnly Property Format As New ChartFormat()
        Public Sub Delete()
        End Sub
        Public Sub [Select]()
        End Sub
    End Class

    Public Class Gridlines
        Public ReadOnly Property Border As New Border()
        Public ReadOnly Property Format As New ChartFormat()
        Public Sub Delete()
        End Sub
    End Class

    Public Class ChartColorFormat
        Public Property SchemeColor As Object = 0
        Public Property RGB As Object = 0
        Public Property Type As Object = 0
    End Class

    Public Class ChartFillFormat
        Public ReadOnly Property ForeColor As New ChartColorFormat()
        Public ReadOnly Property BackColor As New ChartColorFormat()
        Public Property Visible As Object = MsoTriState.msoTrue
        Public Property GradientStyle As Object = 0
        Public Property GradientVariant As Object = 0
        Public Property PictureFile As Object = Nothing
        Public Sub TwoColorGradient(ByVal Style As Object, ByVal [Variant] As Object)
            GradientStyle = Style : GradientVariant = [Variant]
        End Sub
        ''' <summary>
        ''' Degree is ignored and only the style and variant are stored.
        ''' </summary>
        Public Sub OneColorGradient(ByVal Style As Object, ByVal [Variant] As Object, ByVal Degree As Object)
            GradientStyle = Style : GradientVariant = [Variant]
        End Sub
        Public Sub Solid()
            GradientStyle = 0
        End Sub
        Public Sub UserPicture(Optional ByVal PictureFile As Object = Nothing, Optional ByVal PictureFormat As Object = Nothing, Optional ByVal PictureStackUnit As Object = Nothing, Optional ByVal PicturePlacement As Object = Nothing)
            Me.PictureFile = PictureFile
        End Sub
    End Class

    Public Class ChartFormat
        Public ReadOnly Property Fill As New FillFormat()
        Public ReadOnly Property Line As New LineFormat()
        Public ReadOnly Property Shadow As New ShadowFormat()
        Public ReadOnly Property ThreeD As New ThreeDFormat()
    End Class

    ''' <summary>Plot area, chart area, walls: size in points and fill/border settings.</summary>
    Public Class PlotArea
        Friend Sub New(w As Double, h As Double)
            Width = w : Height = h : InsideWidth = w - 20 : InsideHeight = h - 20
        End Sub
        Public Property Width As Object
        Public Property Height As Object
        Public Property Left As Object = 40.0
        Public Property Top As Object = 40.0
        Public Property InsideLeft As Object = 50.0
        Public Property InsideTop As Object = 50.0
        Public Property InsideWidth As Object
        Public Property InsideHeight As Object
        Public ReadOnly Property Fill As New ChartFillFormat()
        Public ReadOnly Property Border As New Border()
        Public ReadOnly Property Interior As New Interior()
        Public ReadOnly Property Format As New ChartFormat()
        Public Sub [Select]()
        End Sub
        Public Sub ClearFormats()
        End Sub
    End Class

    Public Class ChartArea
        Public Property Width As Object = 680.0
        Public Property Height As Object = 450.0
        Public Property Left As Object = 0.0
        Public Property Top As Object = 0.0
        Public ReadOnly Property Fill As New ChartFillFormat()
        Public ReadOnly Property Border As New Border()
        Public ReadOnly Property Interior As New Interior()
        Public ReadOnly Property Font As New Font()
        Public ReadOnly Property Format As New ChartFormat()
        Public Property AutoScaleFont As Object = True
        Public Sub [Select]()
        End Sub
        Public Sub ClearFormats()
        End Sub
    End Class

    Public Class Walls
        Public ReadOnly Property Fill As New ChartFillFormat()
        Public ReadOnly Property Border As New Border()
        Public ReadOnly Property Interior As New Interior()
        Public ReadOnly Property Format As New ChartFormat()
        Public Sub ClearFormats()
        End Sub
    End Class

    Public Class Legend
        Private ReadOnly _c As Chart
        Friend Sub New(c As Chart)
            _c = c
        End Sub
        Public Property Position As Object = XlLegendPosition.xlLegendPositionRight
        Public Property Left As Object = 600.0
        Public Property Top As Object = 150.0
        Public Property Width As Object = 70.0
        Public Property Height As Object = 100.0
        Public ReadOnly Property Font As New Font()
        Public ReadOnly Property Border As New Border()
        Public ReadOnly Property Interior As New Interior()
        Public ReadOnly Property Fill As New ChartFillFormat()
        Private ReadOnly _entries As New Dictionary(Of Integer, LegendEntry)
        Public Function LegendEntries(Optional ByVal Index As Object = Nothing) As Object
            Dim le As New LegendEntries(Me)
            If IsMissing(Index) Then Return le
            Return le.Item(CInt(Index))
        End Function
        Friend Function EntryCount() As Integer
            Return _c._series.Count
        End Function
        Friend Function Entry(i As Integer) As LegendEntry
            If i < 1 OrElse i > EntryCount() Then Throw New System.Runtime.InteropServices.COMException("Invalid legend entry " & i & ".")
            Dim e As LegendEntry = Nothing
            If Not _entries.TryGetValue(i, e) Then e = New LegendEntry() : _entries(i) = e
            Return e
        End Function
        Public Sub Delete()
            _c.HasLegend = False
        End Sub
        Public Sub [Select]()
        End Sub
    End Class

    Public Class LegendEntries
        Implements IEnumerable
        Private ReadOnly _l As Legend
        Friend Sub New(l As Legend)
            _l = l
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return _l.EntryCount()
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal Index As Object) As LegendEntry
            Get
                Return _l.Entry(CInt(Index))
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Enumerable.Range(1, Count).Select(Function(i) _l.Entry(i)).ToList().GetEnumerator()
        End Function
    End Class

    Public Class LegendEntry
        Public ReadOnly Property LegendKey As New LegendKey()
        Public ReadOnly Property Font As New Font()
        Public Sub Delete()
        End Sub
    End Class

    Public Class LegendKey
        Public ReadOnly Property Border As New Border()
        Public ReadOnly Property Interior As New Interior()
        Public Property MarkerBackgroundColorIndex As Object = XlColorIndex.xlColorIndexAutomatic
        Public Property MarkerForegroundColorIndex As Object = XlColorIndex.xlColorIndexAutomatic
        Public Property MarkerStyle As Object = XlMarkerStyle.xlMarkerStyleAutomatic
        Public Property MarkerSize As Object = 5
        Public Property Smooth As Object = False
        Public Property Shadow As Object = False
    End Class

    Public Class Shapes
        Implements IEnumerable
        Private ReadOnly _parent As Object
        Private ReadOnly _items As New List(Of Shape)
        Friend Sub New(parent As Object)
            _parent = parent
        End Sub
        Public ReadOnly Property Parent As Object
            Get
                Return _parent
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal Index As Object) As Shape
            Get
                If TypeOf Index Is String Then
                    Dim s = _items.FirstOrDefault(Function(x) String.Equals(x.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                    If s Is Nothing Then Throw New ArgumentException("No shape named '" & CStr(Index) & "'.")
                    Return s
                End If
                ' An integer outside 1..Count raises the list's ArgumentOutOfRangeException, while
                ' SeriesCollection raises a COMException for the same case.
                Return _items(CInt(Index) - 1)
            End Get
        End Property
        Private Function AddShape(kind As String, l As Single, t As Single, w As Single, h As Single) As Shape
            Dim s As New Shape(Me, kind & " " & (_items.Count + 1), l, t, w, h)
            _items.Add(s)
            Return s
        End Function
        Friend Sub Remove(s As Shape)
            _items.Remove(s)
        End Sub
        Public Function AddTextbox(ByVal Orientation As MsoTextOrientation, ByVal Left As Single, ByVal Top As Single, ByVal Width As Single, ByVal Height As Single) As Shape
            Return AddShape("Text Box", Left, Top, Width, Height)
        End Function
        Public Function AddLine(ByVal BeginX As Single, ByVal BeginY As Single, ByVal EndX As Single, ByVal EndY As Single) As Shape
            Return AddShape("Line", BeginX, BeginY, EndX - BeginX, EndY - BeginY)
        End Function
        ''' <summary>
        ''' Type is ignored; every shape added here is named "AutoShape n".
        ''' </summary>
        Public Function AddShape(ByVal Type As Integer, ByVal Left As Single, ByVal Top As Single, ByVal Width As Single, ByVal Height As Single) As Shape
            Return AddShape("AutoShape", Left, Top, Width, Height)
        End Function
        Public Function AddLabel(ByVal Orientation As MsoTextOrientation, ByVal Left As Single, ByVal Top As Single, ByVal Width As Single, ByVal Height As Single) As Shape
            Return AddShape("Label", Left, Top, Width, Height)
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _items.ToList().GetEnumerator()
        End Function
    End Class

    Public Class Shape
        Private ReadOnly _owner As Shapes
        Friend Sub New(owner As Shapes, name As String, l As Single, t As Single, w As Single, h As Single)
            _owner = owner : Me.Name = name : Left = l : Top = t : Width = w : Height = h
        End Sub
        Public Property Name As String
        Public Property Left As Single
        Public Property Top As Single
        Public Property Width As Single
        Public Property Height As Single
        Public Property Visible As MsoTriState = MsoTriState.msoTrue
        Public Property OnAction As String = ""
        Public Property Placement As Object = 2
        Public ReadOnly Property TextFrame As New TextFrame()
        Public ReadOnly Property Fill As New FillFormat()
        Public ReadOnly Property Line As New LineFormat()
        Public ReadOnly Property ThreeD As New ThreeDFormat()
        Public ReadOnly Property Shadow As New ShadowFormat()
        Public ReadOnly Property Parent As Object
            Get
                Return _owner.Parent
            End Get
        End Property
        ''' <summary>
        ''' RelativeToOriginalSize is ignored and the size is always multiplied by Factor from its
        ''' current value. With msoTrue, Excel scales from the original size instead.
        ''' </summary>
        Public Sub ScaleWidth(ByVal Factor As Single, ByVal RelativeToOriginalSize As MsoTriState, Optional ByVal Scale As Object = Nothing)
            Width *= Factor
        End Sub
        Public Sub ScaleHeight(ByVal Factor As Single, ByVal RelativeToOriginalSize As MsoTriState, Optional ByVal Scale As Object = Nothing)
            Height *= Factor
        End Sub
        Public Sub Delete()
            _owner.Remove(Me)
        End Sub
        Public Sub [Select](Optional ByVal Replace As Object = Nothing)
        End Sub
    End Class

    Public Class TextFrame
        Private ReadOnly _chars As New Characters()
        ''' <summary>
        ''' Start and Length are ignored, so every call returns the same object holding the whole
        ''' text.
        ''' </summary>
        Public Function Characters(Optional ByVal Start As Object = Nothing, Optional ByVal Length As Object = Nothing) As Characters
            Return _chars
        End Function
        Public Property HorizontalAlignment As Object = XlHAlign.xlHAlignLeft
        Public Property VerticalAlignment As Object = XlVAlign.xlVAlignTop
        Public Property AutoSize As Object = False
        Public Property Orientation As Object = MsoTextOrientation.msoTextOrientationHorizontal
        Public Property MarginLeft As Single
        Public Property MarginRight As Single
        Public Property MarginTop As Single
        Public Property MarginBottom As Single
    End Class

End Namespace
