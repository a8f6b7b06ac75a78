' Stand-in for the spreadsheet host's object model: Application, Workbooks, Workbook, Sheets and
' Worksheet (Microsoft.Office.Interop.Excel). Cells, formulas and .xlsx files are handed on to ClosedXML.
Imports ClosedXML.Excel
Imports Microsoft.Office.Core

Namespace Microsoft.Office.Interop.Excel

    ''' <summary>The host application. A host program creates one (New Application()), hands it to the
    ''' add-in's OnConnection, opens/saves files with Workbooks.Open / Workbook.SaveAs and listens to
    ''' WorkbooksChanged / SheetChange to refresh its window.</summary>
    Public Class Application
        Friend ReadOnly _books As New List(Of Workbook)
        Friend _active As Workbook
        Friend _bookCounter As Integer
        Friend _clip As Range
        Friend _findWhat As Object, _findLookAt As Integer = XlLookAt.xlPart, _findMatchCase As Boolean

        ''' <summary>Raised when workbooks or sheets are added, removed, renamed, moved, hidden or activated.</summary>
        Public Event WorkbooksChanged As EventHandler
        ''' <summary>Raised after cells were written (values, formulas, clears, deletes).</summary>
        Public Event SheetChange(ByVal Sh As Object, ByVal Target As Range)
        ''' <summary>Raised when StatusBar is set.</summary>
        Public Event StatusBarChanged As EventHandler

        Public Sub New()
            Workbooks = New Workbooks(Me)
            CommandBars = New CommandBars(Me)
            ActiveWindow = New Window(Me)
        End Sub

        Friend Sub OnStructureChanged()
            RaiseEvent WorkbooksChanged(Me, EventArgs.Empty)
        End Sub
        Friend Sub OnSheetChange(sh As Object, target As Range)
            RaiseEvent SheetChange(sh, target)
        End Sub

        Public ReadOnly Property Application As Application
            Get
                Return Me
            End Get
        End Property
        Public ReadOnly Property Parent As Object
            Get
                Return Me
            End Get
        End Property
        Public ReadOnly Property Name As String = "Microsoft Excel"
        Public ReadOnly Property Workbooks As Workbooks
        Public ReadOnly Property CommandBars As CommandBars
        Public ReadOnly Property ActiveWindow As Window
        Public Property Version As String = "14.0"
        ''' <summary>
        ''' This stub only stores ScreenUpdating, Calculation, DisplayAlerts, Interactive,
        ''' EnableEvents and Visible; setting them changes nothing else. In Excel they suppress
        ''' screen updates, switch recalculation mode, hide prompts and stop events.
        ''' </summary>
        Public Property ScreenUpdating As Boolean = True
        Public Property Calculation As Object = XlCalculation.xlCalculationAutomatic
        Public Property DisplayAlerts As Boolean = True
        Public Property Interactive As Boolean = True
        Public Property ReferenceStyle As Object = XlReferenceStyle.xlA1
        Public Property EnableEvents As Boolean = True
        Public Property Visible As Boolean = True
        Public Property Cursor As Object = Constants.xlAutomatic
        Public Property Caption As String = "Microsoft Excel"
        Public Property UserName As String = Environment.UserName
        ''' <summary>
        ''' This stub always returns 1 for both handles, unlike Excel, which returns real instance
        ''' and window handles.
        ''' </summary>
        Public ReadOnly Property Hinstance As Integer = 1
        Public ReadOnly Property Hwnd As Integer = 1
        ''' <summary>
        ''' This stub always returns "." here, unlike Excel, which returns the separator set for the
        ''' application or the system.
        ''' </summary>
        Public ReadOnly Property DecimalSeparator As String = "."

        Private _status As Object = False
        Public Property StatusBar As Object
            Get
                Return _status
            End Get
            Set(value As Object)
                _status = value
                RaiseEvent StatusBarChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property CutCopyMode As Object
            Get
                ' This stub gives only True or False, unlike Excel, which gives False, xlCopy or
                ' xlCut.
                Return _clip IsNot Nothing
            End Get
            Set(value As Object)
                If Not CBool(If(value, False)) Then _clip = Nothing
            End Set
        End Property

        Public ReadOnly Property ActiveWorkbook As Workbook
            Get
                Return _active
            End Get
        End Property

        Public ReadOnly Property ActiveSheet As Object
            Get
                Return If(_active Is Nothing, Nothing, _active.ActiveSheet)
            End Get
        End Property

        Public ReadOnly Property ActiveChart As Chart
            Get
                Return TryCast(ActiveSheet, Chart)
            End Get
        End Property

        Public ReadOnly Property ActiveCell As Range
            Get
                Dim r = TryCast(Selection, Range)
                If r Is Nothing Then Return Nothing
                Return r.Cells(1, 1)
            End Get
        End Property

        Private Function ActiveWs() As Worksheet
            Dim ws = TryCast(ActiveSheet, Worksheet)
            If ws Is Nothing Then Throw New InvalidOperationException("There is no active worksheet.")
            Return ws
        End Function

        Private Function ActiveWb() As Workbook
            If _active Is Nothing Then Throw New InvalidOperationException("There is no active workbook.")
            Return _active
        End Function

        Public ReadOnly Property Sheets As Sheets
            Get
                Return ActiveWb().Sheets
            End Get
        End Property
        Public ReadOnly Property Worksheets As Sheets
            Get
                Return ActiveWb().Worksheets
            End Get
        End Property
        Public ReadOnly Property Charts As Sheets
            Get
                Return ActiveWb().Charts
            End Get
        End Property
        Public ReadOnly Property Cells As Range
            Get
                Return ActiveWs().Cells
            End Get
        End Property
        Public ReadOnly Property Rows As Range
            Get
                Return ActiveWs().Rows
            End Get
        End Property
        Public ReadOnly Property Columns As Range
            Get
                Return ActiveWs().Columns
            End Get
        End Property
        Public ReadOnly Property Range(ByVal Cell1 As Object, Optional ByVal Cell2 As Object = Nothing) As Range
            Get
                Dim r1 = TryCast(Cell1, Range)
                If r1 IsNot Nothing Then Return r1.Worksheet.Range(Cell1, Cell2)
                Return ActiveWs().Range(Cell1, Cell2)
            End Get
        End Property

        Public ReadOnly Property Selection As Object
            Get
                Dim s = ActiveSheet
                If TypeOf s Is Worksheet Then Return DirectCast(s, Worksheet).SelectionRange
                Return s
            End Get
        End Property

        Public Function Union(ByVal Arg1 As Range, ByVal Arg2 As Range, ByVal ParamArray Args() As Object) As Range
            Dim areas As New List(Of Area)(Arg1._areas)
            areas.AddRange(Arg2._areas)
            For Each a In Args
                Dim r = TryCast(a, Range)
                If r IsNot Nothing Then areas.AddRange(r._areas)
            Next
            Return New Range(Arg1.Worksheet, areas)
        End Function

        Public Function Intersect(ByVal Arg1 As Range, ByVal Arg2 As Range) As Range
            ' This stub intersects only the first area of each range, unlike Excel, which
            ' intersects every area.
            Dim a = Arg1._areas(0), b = Arg2._areas(0)
            Dim r1 = Math.Max(a.R1, b.R1), r2 = Math.Min(a.R2, b.R2), c1 = Math.Max(a.C1, b.C1), c2 = Math.Min(a.C2, b.C2)
            If r1 > r2 OrElse c1 > c2 Then Return Nothing
            Return New Range(Arg1.Worksheet, New Area(r1, c1, r2, c2))
        End Function

        ''' <summary>Converts references between R1C1 and A1. Relative R1C1 references are taken relative to
        ''' RelativeTo (default A1).</summary>
        Public Function ConvertFormula(ByVal Formula As Object, ByVal FromReferenceStyle As XlReferenceStyle, Optional ByVal ToReferenceStyle As Object = Nothing, Optional ByVal ToAbsolute As Object = Nothing, Optional ByVal RelativeTo As Object = Nothing) As Object
            Dim f = CStr(Formula)
            Dim baseR = 1, baseC = 1
            Dim rel = TryCast(RelativeTo, Range)
            If rel IsNot Nothing Then baseR = rel.Row : baseC = rel.Column
            Dim toStyle = If(IsMissing(ToReferenceStyle), FromReferenceStyle, CType(CInt(ToReferenceStyle), XlReferenceStyle))
            ' This stub converts only from R1C1 to A1 and returns every other formula unchanged,
            ' unlike Excel, which also converts A1 to R1C1.
            If FromReferenceStyle = XlReferenceStyle.xlR1C1 AndAlso toStyle = XlReferenceStyle.xlA1 Then
                Dim abs = IsMissing(ToAbsolute) OrElse CInt(ToAbsolute) = XlReferenceType.xlAbsolute
                Return R1C1ToA1(f, baseR, baseC, abs)
            End If
            Return f
        End Function

        ''' <summary>InputBox. With Type 8 shows a small dialog (Form "RangeInputDialog" with TextBox
        ''' "txtAddress", Buttons "btnOK"/"btnCancel") and returns the Range typed, or False on Cancel.</summary>
        Public Function InputBox(ByVal Prompt As String, Optional ByVal Title As Object = Nothing, Optional ByVal [Default] As Object = Nothing, Optional ByVal Left As Object = Nothing, Optional ByVal Top As Object = Nothing, Optional ByVal HelpFile As Object = Nothing, Optional ByVal HelpContextID As Object = Nothing, Optional ByVal Type As Object = Nothing) As Object
            Dim t = If(IsMissing(Type), 2, CInt(Type))
            Dim def = ""
            If TypeOf [Default] Is Range Then
                def = DirectCast([Default], Range).Address(External:=True)
            ElseIf Not IsMissing([Default]) Then
                def = CStr([Default])
            End If
            Dim ttl = If(IsMissing(Title), "Input", CStr(Title))
            Using dlg As New RangeInputDialog(Me, Prompt, ttl, def, (t And 8) <> 0)
                If dlg.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Return False
                If (t And 8) <> 0 Then Return dlg.Result
                ' Text that is not a number falls through and comes back as text in this stub,
                ' unlike Excel, which keeps the dialog open until a valid number is entered.
                If (t And 1) <> 0 Then
                    Dim d As Double
                    If TryNumber(dlg.Text1, d) Then Return d
                End If
                If (t And 4) <> 0 Then Return CBool(dlg.Text1)
                Return dlg.Text1
            End Using
        End Function

        ''' <summary>Resolves an address typed by a user: A1 or R1C1, with or without 'Sheet'! prefix,
        ''' comma-separated areas, or a defined name. Returns Nothing when it is no valid reference.</summary>
        Public Function ResolveAddress(ByVal Address As String) As Range
            Try
                If _active Is Nothing Then Return Nothing
                Dim ws = TryCast(_active.ActiveSheet, Worksheet)
                If ws Is Nothing Then ws = TryCast(_active._items.FirstOrDefault(Function(o) TypeOf o Is Worksheet AndAlso _active.IsVisibleItem(o)), Worksheet)
                Dim areas As New List(Of Area)
                Dim target As Worksheet = Nothing
                For Each part In SplitAreas(Address.Trim().TrimStart("="c))
                    Dim sheet As String = Nothing, local As String = Nothing
                    SplitSheet(part, sheet, local)
                    Dim w = ws
                    If sheet IsNot Nothing Then w = _active.FindWorksheet(sheet)
                    If w Is Nothing Then Return Nothing
                    If target Is Nothing Then target = w
                    Dim a As Area
                    If TryParseLocal(local, 1, 1, a) Then
                        areas.Add(a)
                    Else
                        Dim n = w.Workbook.FindName(local)
                        If n Is Nothing Then Return Nothing
                        If target Is w Then target = n.Worksheet
                        areas.AddRange(n._areas)
                    End If
                Next
                If target Is Nothing OrElse areas.Count = 0 Then Return Nothing
                Return New Range(target, areas)
            Catch
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Recalculation does nothing in this stub, unlike Excel, where Application.Calculate
        ''' recalculates all open workbooks.
        ''' </summary>
        Public Sub Calculate()
        End Sub
        ''' <summary>
        ''' Does nothing in this stub, unlike Excel, where Quit closes the application.
        ''' </summary>
        Public Sub Quit()
        End Sub
        Public Function Evaluate(ByVal Name As Object) As Object
            Dim ws = ActiveWs()
            Return CellValueOf(ws.XL.Evaluate(CStr(Name).TrimStart("="c)), False)
        End Function
    End Class

    Public Class Window
        Friend Sub New(app As Application)
            Application = app
        End Sub
        Public ReadOnly Property Application As Application
        Public Property Zoom As Object = 100
        Public Property WindowState As Object
        Public Property DisplayGridlines As Boolean = True
        Public Property Caption As Object = ""
        ''' <summary>
        ''' Does nothing in this stub, unlike Excel, where it brings the window to the front.
        ''' </summary>
        Public Sub Activate()
        End Sub
    End Class

    Public Class Workbooks
        Implements IEnumerable
        Private ReadOnly _app As Application
        Friend Sub New(app As Application)
            _app = app
        End Sub
        Public ReadOnly Property Application As Application
            Get
                Return _app
            End Get
        End Property
        Public ReadOnly Property Parent As Object
            Get
                Return _app
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return _app._books.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As Workbook
            Get
                If TypeOf Index Is String Then
                    For Each b In _app._books
                        If String.Equals(b.Name, CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return b
                    Next
                    ' This stub throws ArgumentException for an unknown name, unlike Excel, which
                    ' raises a COMException ("Subscript out of range").
                    Throw New ArgumentException("No workbook named '" & CStr(Index) & "'.")
                End If
                Dim i = CInt(Index)
                If i < 1 OrElse i > _app._books.Count Then Throw New ArgumentOutOfRangeException("Index")
                Return _app._books(i - 1)
            End Get
        End Property

        ''' <summary>New workbook ("BookN"), active. Template xlWBATWorksheet gives one sheet, otherwise three.</summary>
        Public Function Add(Optional ByVal Template As Object = Nothing) As Workbook
            _app._bookCounter += 1
            Dim n = 3
            ' A template given as a file name is ignored in this stub and gives an empty
            ' three-sheet workbook, unlike Excel, which creates the workbook from that template
            ' file.
            If Not IsMissing(Template) AndAlso IsNumeric(Template) AndAlso CInt(Template) = XlWBATemplate.xlWBATWorksheet Then n = 1
            Dim xl As New XLWorkbook()
            For i = 1 To n
                xl.Worksheets.Add("Sheet" & i)
            Next
            Dim wb As New Workbook(_app, xl, "Book" & _app._bookCounter, Nothing)
            If Not IsMissing(Template) AndAlso IsNumeric(Template) AndAlso CInt(Template) = XlWBATemplate.xlWBATChart Then
                wb.Charts.Add()
                wb.Worksheets(1).Delete()
            End If
            Register(wb)
            Return wb
        End Function

        ''' <summary>Opens an .xlsx file (through ClosedXML) as a new active workbook.</summary>
        Public Function Open(ByVal Filename As String, Optional ByVal UpdateLinks As Object = Nothing, Optional ByVal [ReadOnly] As Object = Nothing) As Workbook
            ' The UpdateLinks and ReadOnly arguments are ignored in this stub; the file is always
            ' opened writable.
            Dim full = IO.Path.GetFullPath(Filename)
            Dim xl As New XLWorkbook(full)
            If xl.Worksheets.Count = 0 Then xl.Worksheets.Add("Sheet1")
            Dim wb As New Workbook(_app, xl, IO.Path.GetFileName(full), full)
            Register(wb)
            Return wb
        End Function

        Private Sub Register(wb As Workbook)
            _app._books.Add(wb)
            _app._active = wb
            _app.OnStructureChanged()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _app._books.ToList().GetEnumerator()
        End Function
    End Class

    Public Interface _Workbook
        ReadOnly Property Application As Application
        ReadOnly Property Name As String
        ReadOnly Property Sheets As Sheets
        ReadOnly Property Worksheets As Sheets
        ReadOnly Property Charts As Sheets
        ReadOnly Property ActiveSheet As Object
        ReadOnly Property ActiveChart As Chart
        Property Saved As Boolean
        ReadOnly Property [ReadOnly] As Boolean
        Sub Activate()
        Sub SaveAs(ByVal Filename As Object)
        Sub Save()
        Sub Close(Optional ByVal SaveChanges As Object = Nothing, Optional ByVal Filename As Object = Nothing)
    End Interface

    Public Class Workbook
        Implements _Workbook

        Friend ReadOnly XL As XLWorkbook
        Friend ReadOnly _items As New List(Of Object) ' Worksheet or Chart, in tab order
        Friend ReadOnly _names As New Dictionary(Of String, Range)(StringComparer.OrdinalIgnoreCase)
        Friend _activeSheet As Object
        Private ReadOnly _app As Application
        Private _name As String
        Private _path As String

        Friend Sub New(app As Application, xl As XLWorkbook, name As String, path As String)
            _app = app : Me.XL = xl : _name = name : _path = path
            For Each w In xl.Worksheets
                _items.Add(New Worksheet(Me, w))
            Next
            For Each w In _items
                If DirectCast(w, Worksheet).XL.Visibility = XLWorksheetVisibility.Visible Then _activeSheet = w : Exit For
            Next
            If _activeSheet Is Nothing Then _activeSheet = _items(0)
            Try
                For Each dn In xl.DefinedNames
                    Dim xr = dn.Ranges.FirstOrDefault()
                    If xr Is Nothing Then Continue For
                    Dim w = FindWorksheet(xr.Worksheet.Name)
                    If w IsNot Nothing Then _names(dn.Name) = New Range(w, New Area(xr.RangeAddress.FirstAddress.RowNumber, xr.RangeAddress.FirstAddress.ColumnNumber, xr.RangeAddress.LastAddress.RowNumber, xr.RangeAddress.LastAddress.ColumnNumber))
                Next
            Catch
            End Try
            Sheets = New Sheets(Me, 0)
            Worksheets = New Sheets(Me, 1)
            Charts = New Sheets(Me, 2)
        End Sub

        Public ReadOnly Property Application As Application Implements _Workbook.Application
            Get
                Return _app
            End Get
        End Property
        Public ReadOnly Property Parent As Object
            Get
                Return _app
            End Get
        End Property
        Public ReadOnly Property Name As String Implements _Workbook.Name
            Get
                Return _name
            End Get
        End Property
        Public ReadOnly Property FullName As String
            Get
                Return If(_path, _name)
            End Get
        End Property
        Public ReadOnly Property Path As String
            Get
                Return If(_path Is Nothing, "", IO.Path.GetDirectoryName(_path))
            End Get
        End Property
        Public ReadOnly Property Sheets As Sheets Implements _Workbook.Sheets
        Public ReadOnly Property Worksheets As Sheets Implements _Workbook.Worksheets
        Public ReadOnly Property Charts As Sheets Implements _Workbook.Charts
        Public Property Saved As Boolean Implements _Workbook.Saved
        Public ReadOnly Property [ReadOnly] As Boolean Implements _Workbook.ReadOnly
            Get
                ' This stub always returns False, unlike Excel, which returns True for a workbook
                ' opened read-only.
                Return False
            End Get
        End Property
        Public ReadOnly Property ActiveSheet As Object Implements _Workbook.ActiveSheet
            Get
                Return _activeSheet
            End Get
        End Property
        Public ReadOnly Property ActiveChart As Chart Implements _Workbook.ActiveChart
            Get
                Return TryCast(_activeSheet, Chart)
            End Get
        End Property

        Public Sub Activate() Implements _Workbook.Activate
            _app._active = Me
            _app.OnStructureChanged()
        End Sub

        ''' <summary>Saves the worksheets (values, formulas, formats, names) to an .xlsx file. Chart sheets are not saved.</summary>
        Public Sub SaveAs(ByVal Filename As Object) Implements _Workbook.SaveAs
            Dim full = IO.Path.GetFullPath(CStr(Filename))
            Dim pos = 1
            For Each o In _items
                Dim w = TryCast(o, Worksheet)
                If w IsNot Nothing Then w.XL.Position = pos : pos += 1
            Next
            Try
                For Each kv In _names
                    If XL.DefinedNames.Contains(kv.Key) Then XL.DefinedNames.Delete(kv.Key)
                    XL.DefinedNames.Add(kv.Key, kv.Value.XLRange)
                Next
            Catch
            End Try
            XL.SaveAs(full)
            _path = full
            _name = IO.Path.GetFileName(full)
            Saved = True
            _app.OnStructureChanged()
        End Sub

        Public Sub Save() Implements _Workbook.Save
            If _path Is Nothing Then SaveAs(IO.Path.Combine(Environment.CurrentDirectory, _name & ".xlsx")) Else SaveAs(_path)
        End Sub

        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing, Optional ByVal Filename As Object = Nothing) Implements _Workbook.Close
            ' With SaveChanges omitted, this stub closes without saving, unlike Excel, which asks
            ' the user whether to save a changed workbook while DisplayAlerts is on.
            If Not IsMissing(SaveChanges) AndAlso CBool(SaveChanges) Then
                If IsMissing(Filename) Then Save() Else SaveAs(Filename)
            End If
            _app._books.Remove(Me)
            If _app._active Is Me Then _app._active = If(_app._books.Count > 0, _app._books(_app._books.Count - 1), Nothing)
            _app.OnStructureChanged()
        End Sub

        Friend Function FindWorksheet(name As String) As Worksheet
            For Each o In _items
                Dim w = TryCast(o, Worksheet)
                If w IsNot Nothing AndAlso String.Equals(w.Name, name, StringComparison.OrdinalIgnoreCase) Then Return w
            Next
            Return Nothing
        End Function

        Friend Function FindName(name As String) As Range
            Dim r As Range = Nothing
            If _names.TryGetValue(name.Trim(), r) Then Return r
            Return Nothing
        End Function

        Friend Function SheetNameOf(o As Object) As String
            If TypeOf o Is Worksheet Then Return DirectCast(o, Worksheet).Name
            Return DirectCast(o, Chart).Name
        End Function

        Friend Function NameTaken(n As String, except As Object) As Boolean
            For Each o In _items
                If o IsNot except AndAlso String.Equals(SheetNameOf(o), n, StringComparison.OrdinalIgnoreCase) Then Return True
            Next
            Return False
        End Function

        Friend Function NewSheetName(prefix As String) As String
            Dim i = 1
            While NameTaken(prefix & i, Nothing)
                i += 1
            End While
            Return prefix & i
        End Function

        Friend Sub RemoveItem(o As Object)
            Dim idx = _items.IndexOf(o)
            If idx < 0 Then Return
            _items.RemoveAt(idx)
            If TypeOf o Is Worksheet Then XL.Worksheets.Delete(DirectCast(o, Worksheet).XL.Name)
            Dim dead = _names.Where(Function(kv) kv.Value.Worksheet Is o).Select(Function(kv) kv.Key).ToList()
            For Each k In dead
                _names.Remove(k)
            Next
            If _activeSheet Is o Then
                _activeSheet = Nothing
                For k = Math.Min(idx, _items.Count - 1) To 0 Step -1
                    If IsVisibleItem(_items(k)) Then _activeSheet = _items(k) : Exit For
                Next
                If _activeSheet Is Nothing AndAlso _items.Count > 0 Then _activeSheet = _items(0)
            End If
            _app.OnStructureChanged()
        End Sub

        Friend Function IsVisibleItem(o As Object) As Boolean
            If TypeOf o Is Worksheet Then Return CInt(DirectCast(o, Worksheet).Visible) = XlSheetVisibility.xlSheetVisible
            Return CInt(DirectCast(o, Chart).Visible) = XlSheetVisibility.xlSheetVisible
        End Function

        Friend Sub MoveItem(o As Object, Before As Object, After As Object)
            If IsMissing(Before) AndAlso IsMissing(After) Then Return
            _items.Remove(o)
            If Not IsMissing(Before) Then
                Dim i = _items.IndexOf(Before)
                _items.Insert(If(i < 0, 0, i), o)
            Else
                Dim i = _items.IndexOf(After)
                _items.Insert(If(i < 0, _items.Count, i + 1), o)
            End If
            _app.OnStructureChanged()
        End Sub

        Friend Sub ActivateItem(o As Object)
            _activeSheet = o
            _app._active = Me
            _app.OnStructureChanged()
        End Sub
    End Class

    ''' <summary>Sheets (kind 0: all), Worksheets (kind 1) or Charts (kind 2) of a workbook.</summary>
    Public Class Sheets
        Implements IEnumerable
        Private ReadOnly _wb As Workbook
        Private ReadOnly _kind As Integer
        Friend Sub New(wb As Workbook, kind As Integer)
            _wb = wb : _kind = kind
        End Sub

        Private Function List() As List(Of Object)
            Select Case _kind
                Case 1 : Return _wb._items.Where(Function(o) TypeOf o Is Worksheet).ToList()
                Case 2 : Return _wb._items.Where(Function(o) TypeOf o Is Chart).ToList()
                Case Else : Return _wb._items.ToList()
            End Select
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
        Public ReadOnly Property Count As Integer
            Get
                Return List().Count
            End Get
        End Property

        ''' <summary>By 1-based index or case-insensitive name; throws when there is no such sheet.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As Object
            Get
                Dim l = List()
                If TypeOf Index Is String Then
                    For Each o In l
                        If String.Equals(_wb.SheetNameOf(o), CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return o
                    Next
                    Throw New System.Runtime.InteropServices.COMException("Subscript out of range: no sheet named '" & CStr(Index) & "'.", &H8002000B)
                End If
                Dim i = CInt(Index)
                If i < 1 OrElse i > l.Count Then Throw New System.Runtime.InteropServices.COMException("Subscript out of range.", &H8002000B)
                Return l(i - 1)
            End Get
        End Property

        Public ReadOnly Property Visible As Object
            Get
                Return XlSheetVisibility.xlSheetVisible
            End Get
        End Property

        ''' <summary>Adds Count sheets (worksheets, or charts for the Charts collection) before Before,
        ''' after After, or before the active sheet; the last one added becomes active and is returned.</summary>
        Public Function Add(Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing, Optional ByVal Count As Object = Nothing, Optional ByVal Type As Object = Nothing) As Object
            Dim n = If(IsMissing(Count), 1, CInt(Count))
            Dim asChart = _kind = 2 OrElse (Not IsMissing(Type) AndAlso IsNumeric(Type) AndAlso CInt(Type) = XlSheetType.xlChart)
            Dim last As Object = Nothing
            For k = 1 To n
                Dim o As Object
                If asChart Then
                    o = New Chart(_wb, _wb.NewSheetName("Chart"))
                Else
                    o = New Worksheet(_wb, _wb.XL.Worksheets.Add(_wb.NewSheetName("Sheet")))
                End If
                Dim idx As Integer
                If Not IsMissing(Before) Then
                    idx = _wb._items.IndexOf(Before)
                ElseIf Not IsMissing(After) Then
                    idx = _wb._items.IndexOf(If(last, After)) + 1
                    If idx = 0 Then idx = _wb._items.Count
                Else
                    idx = _wb._items.IndexOf(_wb._activeSheet)
                End If
                If idx < 0 Then idx = 0
                _wb._items.Insert(Math.Min(idx, _wb._items.Count), o)
                _wb._activeSheet = o
                last = o
            Next
            _wb.Application._active = _wb
            _wb.Application.OnStructureChanged()
            Return last
        End Function

        ''' <summary>
        ''' Does nothing in this stub, unlike Excel, where it selects the sheets in the collection.
        ''' </summary>
        Public Sub [Select](Optional ByVal Replace As Object = Nothing)
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List().GetEnumerator()
        End Function
    End Class

    Public Class Worksheet
        Friend ReadOnly XL As IXLWorksheet
        Private ReadOnly _wb As Workbook
        Friend _selection As Range

        Friend Sub New(wb As Workbook, xl As IXLWorksheet)
            _wb = wb : Me.XL = xl
        End Sub

        Friend ReadOnly Property Workbook As Workbook
            Get
                Return _wb
            End Get
        End Property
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
                Return XL.Name
            End Get
            Set(value As String)
                If _wb.NameTaken(value, Me) Then Throw New System.Runtime.InteropServices.COMException("That name is already taken.")
                XL.Name = value
                _wb.Application.OnStructureChanged()
            End Set
        End Property
        Public ReadOnly Property Index As Integer
            Get
                Return _wb._items.IndexOf(Me) + 1
            End Get
        End Property
        Public Property Visible As Object
            Get
                Select Case XL.Visibility
                    Case XLWorksheetVisibility.Hidden : Return XlSheetVisibility.xlSheetHidden
                    Case XLWorksheetVisibility.VeryHidden : Return XlSheetVisibility.xlSheetVeryHidden
                    Case Else : Return XlSheetVisibility.xlSheetVisible
                End Select
            End Get
            Set(value As Object)
                Dim v As Integer
                If TypeOf value Is Boolean Then v = If(CBool(value), -1, 0) Else v = CInt(value)
                If v = XlSheetVisibility.xlSheetVisible OrElse v = 1 Then
                    XL.Visibility = XLWorksheetVisibility.Visible
                Else
                    If Not _wb._items.Any(Function(o) o IsNot Me AndAlso _wb.IsVisibleItem(o)) Then
                        Throw New System.Runtime.InteropServices.COMException("Unable to set the Visible property of the Worksheet class: the last visible sheet cannot be hidden.")
                    End If
                    XL.Visibility = If(v = XlSheetVisibility.xlSheetVeryHidden, XLWorksheetVisibility.VeryHidden, XLWorksheetVisibility.Hidden)
                    If _wb._activeSheet Is Me Then _wb._activeSheet = _wb._items.First(Function(o) _wb.IsVisibleItem(o))
                End If
                _wb.Application.OnStructureChanged()
            End Set
        End Property

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me, New Area(1, 1, MaxRow, MaxCol))
            End Get
        End Property
        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Me, New Area(1, 1, MaxRow, MaxCol), 1)
            End Get
        End Property
        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Me, New Area(1, 1, MaxRow, MaxCol), 2)
            End Get
        End Property
        Public ReadOnly Property UsedRange As Range
            Get
                Dim lr = XL.LastRowUsed(), lc = XL.LastColumnUsed()
                Return New Range(Me, New Area(1, 1, If(lr Is Nothing, 1, lr.RowNumber()), If(lc Is Nothing, 1, lc.ColumnNumber())))
            End Get
        End Property

        ''' <summary>Range("A1"), ("A1:B2"), ("A:A"), a defined name, (cell1, cell2) with strings or Ranges.</summary>
        Public ReadOnly Property Range(ByVal Cell1 As Object, Optional ByVal Cell2 As Object = Nothing) As Range
            Get
                Dim a = ToRange(Cell1)
                If IsMissing(Cell2) Then Return a
                Dim b = ToRange(Cell2)
                Dim x = a._areas(0), y = b._areas(0)
                Return New Range(a.Worksheet, New Area(Math.Min(x.R1, y.R1), Math.Min(x.C1, y.C1), Math.Max(x.R2, y.R2), Math.Max(x.C2, y.C2)))
            End Get
        End Property

        Private Function ToRange(c As Object) As Range
            If TypeOf c Is Range Then Return DirectCast(c, Range)
            Dim r = ParseRef(CStr(c), 1, 1)
            If r Is Nothing Then Throw New System.Runtime.InteropServices.COMException("Method 'Range' of object '_Worksheet' failed: '" & CStr(c) & "'.")
            Return r
        End Function

        ''' <summary>Parses a reference (possibly several areas, sheet-qualified or a defined name) on this sheet.</summary>
        Friend Function ParseRef(text As String, baseRow As Integer, baseCol As Integer) As Range
            Dim areas As New List(Of Area)
            Dim target As Worksheet = Nothing
            For Each part In SplitAreas(text)
                Dim sheet As String = Nothing, local As String = Nothing
                SplitSheet(part, sheet, local)
                Dim w = Me
                If sheet IsNot Nothing Then w = _wb.FindWorksheet(sheet)
                If w Is Nothing Then Return Nothing
                Dim a As Area
                If TryParseLocal(local, baseRow, baseCol, a) Then
                    areas.Add(a)
                    If target Is Nothing Then target = w
                Else
                    Dim n = _wb.FindName(local)
                    If n Is Nothing Then Return Nothing
                    areas.AddRange(n._areas)
                    If target Is Nothing Then target = n.Worksheet
                End If
            Next
            If areas.Count = 0 Then Return Nothing
            Return New Range(target, areas)
        End Function

        Friend ReadOnly Property SelectionRange As Range
            Get
                If _selection Is Nothing Then _selection = New Range(Me, New Area(1, 1, 1, 1))
                Return _selection
            End Get
        End Property

        Public Sub Activate()
            _wb.ActivateItem(Me)
        End Sub
        Public Sub [Select](Optional ByVal Replace As Object = Nothing)
            _wb.ActivateItem(Me)
        End Sub
        Public Sub Delete()
            ' This stub deletes at once, with no prompt and no check for the last visible sheet.
            ' Excel asks for confirmation while DisplayAlerts is on and refuses to delete the only
            ' visible sheet.
            _wb.RemoveItem(Me)
        End Sub
        Public Sub Move(Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing)
            _wb.MoveItem(Me, Before, After)
        End Sub
        ''' <summary>
        ''' Does nothing in this stub, unlike Excel, where it recalculates the sheet.
        ''' </summary>
        Public Sub Calculate()
        End Sub
        ''' <summary>
        ''' Does nothing in this stub and ignores the password, unlike Excel, where protection
        ''' blocks edits to locked cells.
        ''' </summary>
        Public Sub Protect(Optional ByVal Password As Object = Nothing, Optional ByVal DrawingObjects As Object = Nothing, Optional ByVal Contents As Object = Nothing, Optional ByVal Scenarios As Object = Nothing)
        End Sub
        ''' <summary>
        ''' Does nothing in this stub and ignores the password, unlike Excel, which checks the
        ''' password before removing protection.
        ''' </summary>
        Public Sub Unprotect(Optional ByVal Password As Object = Nothing)
        End Sub
        Public Sub Paste(Optional ByVal Destination As Object = Nothing, Optional ByVal Link As Object = Nothing)
            Dim d = TryCast(Destination, Range)
            If d Is Nothing Then d = SelectionRange
            d.PasteSpecial(XlPasteType.xlPasteAll)
        End Sub
        Public ReadOnly Property Shapes As New Shapes(Me)
        Public Property StandardWidth As Object = 8.43
    End Class

End Namespace
