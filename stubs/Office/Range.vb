' Stand-in for the spreadsheet host's object model: Range and its parts (Areas, Font, Interior,
' Borders, Border, Characters) of Microsoft.Office.Interop.Excel. Cell contents and styles are kept in
' the ClosedXML worksheet behind each Worksheet.
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports ClosedXML.Excel

Namespace Microsoft.Office.Interop.Excel

    Friend Module CellIO
        Private Const ErrBase As Integer = -2146828288 ' CVErr(n) = &H800A0000 Or n

        Public Function ErrorCode(e As XLError) As Integer
            Select Case e
                Case XLError.NullValue : Return ErrBase + 2000
                Case XLError.DivisionByZero : Return ErrBase + 2007
                Case XLError.IncompatibleValue : Return ErrBase + 2015
                Case XLError.CellReference : Return ErrBase + 2023
                Case XLError.NameNotRecognized : Return ErrBase + 2029
                Case XLError.NumberInvalid : Return ErrBase + 2036
                Case Else : Return ErrBase + 2042
            End Select
        End Function

        Public Function CellValueOf(v As XLCellValue, asValue2 As Boolean) As Object
            Select Case v.Type
                Case XLDataType.Blank : Return Nothing
                Case XLDataType.Boolean : Return v.GetBoolean()
                Case XLDataType.Number : Return v.GetNumber()
                Case XLDataType.Text : Return v.GetText()
                Case XLDataType.Error : Return ErrorCode(v.GetError())
                Case XLDataType.DateTime
                    If asValue2 Then Return v.GetUnifiedNumber()
                    Return v.GetDateTime()
                Case XLDataType.TimeSpan
                    Return v.GetUnifiedNumber()
            End Select
            Return Nothing
        End Function

        Public Function ToXL(o As Object) As XLCellValue
            Dim r As XLCellValue
            If RefUtil.IsMissing(o) Then
                r = Blank.Value
            ElseIf TypeOf o Is Boolean Then
                r = CBool(o)
            ElseIf TypeOf o Is Date Then
                r = CDate(o)
            ElseIf TypeOf o Is String Then
                r = CStr(o)
            ElseIf TypeOf o Is Double OrElse TypeOf o Is Single OrElse TypeOf o Is Decimal OrElse TypeOf o Is Integer OrElse TypeOf o Is Long OrElse TypeOf o Is Short OrElse TypeOf o Is Byte OrElse TypeOf o Is UInteger OrElse TypeOf o Is ULong OrElse TypeOf o Is UShort OrElse TypeOf o Is SByte Then
                Dim d = CDbl(o)
                If Double.IsNaN(d) OrElse Double.IsInfinity(d) Then r = XLError.NumberInvalid Else r = d
            ElseIf TypeOf o Is XLError Then
                r = CType(o, XLError)
            Else
                r = o.ToString()
            End If
            Return r
        End Function

        Private ReadOnly ReFunc As New Regex("([A-Za-z][A-Za-z0-9.]*)\s*\(")

        ''' <summary>Formula text as stored for ClosedXML: no "=", A1 references, function names in capitals.</summary>
        Public Function NormalizeFormula(f As String, row As Integer, col As Integer) As String
            Dim t = f.Trim()
            If t.StartsWith("=") Then t = t.Substring(1).Trim()
            If LooksR1C1(t) Then t = R1C1ToA1(t, row, col)
            Return MapOutsideStrings(t, Function(s) ReFunc.Replace(s, Function(m) m.Groups(1).Value.ToUpperInvariant() & "("))
        End Function

        Public Function ReadCell(ws As Worksheet, r As Integer, c As Integer, asValue2 As Boolean) As Object
            Dim cell = ws.XL.Cell(r, c)
            If cell.HasFormula Then
                Dim f = cell.FormulaA1
                If f.IndexOf("CORREL", StringComparison.OrdinalIgnoreCase) >= 0 Then
                    Try
                        Return CellValueOf(ws.XL.Evaluate(ReplaceCorrel(ws, f), ColLetter(c) & r), asValue2)
                    Catch
                        Return ErrorCode(XLError.NameNotRecognized)
                    End Try
                End If
                Try
                    Return CellValueOf(cell.Value, asValue2)
                Catch
                    Return ErrorCode(XLError.NameNotRecognized)
                End Try
            End If
            Return CellValueOf(cell.Value, asValue2)
        End Function

        ''' <summary>ClosedXML has no CORREL: each CORREL(a, b) is replaced by its computed value.</summary>
        Public Function ReplaceCorrel(ws As Worksheet, f As String) As String
            Dim re As New Regex("CORREL\s*\(", RegexOptions.IgnoreCase)
            Dim m = re.Match(f)
            While m.Success
                Dim depth = 1, i = m.Index + m.Length
                Dim args As New List(Of String)
                Dim start = i
                While i < f.Length AndAlso depth > 0
                    Dim ch = f(i)
                    If ch = "("c Then depth += 1
                    If ch = ")"c Then depth -= 1
                    If (ch = ","c AndAlso depth = 1) OrElse depth = 0 Then args.Add(f.Substring(start, i - start)) : start = i + 1
                    i += 1
                End While
                Dim lit = "NA()"
                If args.Count = 2 Then
                    Dim x = Numbers(ws, args(0)), y = Numbers(ws, args(1))
                    Dim r = Correl(x, y)
                    If Not Double.IsNaN(r) Then lit = r.ToString("R", CultureInfo.InvariantCulture)
                End If
                f = f.Substring(0, m.Index) & lit & f.Substring(i)
                m = re.Match(f, m.Index + lit.Length)
            End While
            Return f
        End Function

        Private Function Numbers(ws As Worksheet, arg As String) As List(Of Double?)
            Dim res As New List(Of Double?)
            Dim rng = ws.ParseRef(arg.Trim(), 1, 1)
            If rng Is Nothing Then Return res
            For Each a In rng._areas
                For r = a.R1 To a.R2
                    For c = a.C1 To a.C2
                        Dim v = ReadCell(rng.Worksheet, r, c, True)
                        If TypeOf v Is Double Then res.Add(CDbl(v)) Else res.Add(Nothing)
                    Next
                Next
            Next
            Return res
        End Function

        Private Function Correl(x As List(Of Double?), y As List(Of Double?)) As Double
            If x.Count <> y.Count Then Return Double.NaN
            Dim xs As New List(Of Double), ys As New List(Of Double)
            For i = 0 To x.Count - 1
                If x(i).HasValue AndAlso y(i).HasValue Then xs.Add(x(i).Value) : ys.Add(y(i).Value)
            Next
            If xs.Count < 2 Then Return Double.NaN
            Dim mx = xs.Average(), my = ys.Average()
            Dim sxy = 0.0, sxx = 0.0, syy = 0.0
            For i = 0 To xs.Count - 1
                sxy += (xs(i) - mx) * (ys(i) - my) : sxx += (xs(i) - mx) ^ 2 : syy += (ys(i) - my) ^ 2
            Next
            If sxx = 0 OrElse syy = 0 Then Return Double.NaN
            Return sxy / Math.Sqrt(sxx * syy)
        End Function

        ''' <summary>Writes one value as a user would type it (strings are parsed: formulas, numbers, ').</summary>
        Public Sub WriteCell(ws As Worksheet, r As Integer, c As Integer, v As Object)
            Dim cell = ws.XL.Cell(r, c)
            If TypeOf v Is String AndAlso (CStr(v) = "" OrElse CStr(v).StartsWith("'")) Then
                ' As in the host: "" empties the cell; a leading apostrophe is the prefix (ClosedXML drops it).
                If cell.HasFormula Then cell.FormulaA1 = ""
                If CStr(v) = "" Then cell.Value = Blank.Value Else cell.Value = CStr(v)
                Return
            End If
            If TypeOf v Is String Then
                Dim isF As Boolean
                Dim p = ParseTyped(CStr(v), cell.Style.NumberFormat.Format, isF)
                If isF Then
                    cell.FormulaA1 = NormalizeFormula(CStr(p), r, c)
                    Return
                End If
                v = p
            End If
            If cell.HasFormula Then cell.FormulaA1 = ""
            cell.Value = ToXL(v)
        End Sub

        Public Function ColorOf(o As Object) As XLColor
            Dim n = CLng(o)
            Return XLColor.FromArgb(CInt(n And &HFF), CInt((n >> 8) And &HFF), CInt((n >> 16) And &HFF))
        End Function

        Public Function IndexColor(o As Object) As XLColor
            Dim i = CInt(o)
            If i < 1 OrElse i > 56 Then Return Nothing
            Return XLColor.FromIndex(i + 7)
        End Function

        Public Function BorderStyleOf(lineStyle As Object, weight As Object) As XLBorderStyleValues
            Dim ls = If(RefUtil.IsMissing(lineStyle), XlLineStyle.xlContinuous, CInt(lineStyle))
            Dim w = If(RefUtil.IsMissing(weight), XlBorderWeight.xlThin, CInt(weight))
            Select Case ls
                Case XlLineStyle.xlLineStyleNone, 0 : Return XLBorderStyleValues.None
                Case XlLineStyle.xlDash : Return If(w = XlBorderWeight.xlMedium, XLBorderStyleValues.MediumDashed, XLBorderStyleValues.Dashed)
                Case XlLineStyle.xlDashDot : Return XLBorderStyleValues.DashDot
                Case XlLineStyle.xlDashDotDot : Return XLBorderStyleValues.DashDotDot
                Case XlLineStyle.xlDot : Return XLBorderStyleValues.Dotted
                Case XlLineStyle.xlDouble : Return XLBorderStyleValues.Double
            End Select
            Select Case w
                Case XlBorderWeight.xlHairline : Return XLBorderStyleValues.Hair
                Case XlBorderWeight.xlMedium : Return XLBorderStyleValues.Medium
                Case XlBorderWeight.xlThick : Return XLBorderStyleValues.Thick
                Case Else : Return XLBorderStyleValues.Thin
            End Select
        End Function

        Public Function HAlignOf(o As Object) As XLAlignmentHorizontalValues
            Select Case CInt(o)
                Case XlHAlign.xlHAlignLeft : Return XLAlignmentHorizontalValues.Left
                Case XlHAlign.xlHAlignCenter : Return XLAlignmentHorizontalValues.Center
                Case XlHAlign.xlHAlignRight : Return XLAlignmentHorizontalValues.Right
                Case XlHAlign.xlHAlignJustify : Return XLAlignmentHorizontalValues.Justify
                Case XlHAlign.xlHAlignFill : Return XLAlignmentHorizontalValues.Fill
                Case XlHAlign.xlHAlignCenterAcrossSelection : Return XLAlignmentHorizontalValues.CenterContinuous
                Case XlHAlign.xlHAlignDistributed : Return XLAlignmentHorizontalValues.Distributed
                Case Else : Return XLAlignmentHorizontalValues.General
            End Select
        End Function

        Public Function VAlignOf(o As Object) As XLAlignmentVerticalValues
            Select Case CInt(o)
                Case XlVAlign.xlVAlignTop : Return XLAlignmentVerticalValues.Top
                Case XlVAlign.xlVAlignCenter : Return XLAlignmentVerticalValues.Center
                Case XlVAlign.xlVAlignJustify : Return XLAlignmentVerticalValues.Justify
                Case XlVAlign.xlVAlignDistributed : Return XLAlignmentVerticalValues.Distributed
                Case Else : Return XLAlignmentVerticalValues.Bottom
            End Select
        End Function
    End Module

    ''' <summary>A range of cells: one or more areas on one worksheet. mode 0 cells, 1 rows, 2 columns
    ''' (what Item and Count go by, as for Excel's Rows/Columns collections).</summary>
    Public Class Range
        Implements IEnumerable, IConvertible

        Friend ReadOnly _ws As Worksheet
        Friend ReadOnly _areas As List(Of Area)
        Friend ReadOnly _mode As Integer

        Friend Sub New(ws As Worksheet, a As Area, Optional mode As Integer = 0)
            Me.New(ws, New List(Of Area) From {a}, mode)
        End Sub
        Friend Sub New(ws As Worksheet, areas As IEnumerable(Of Area), Optional mode As Integer = 0)
            _ws = ws : _areas = areas.ToList() : _mode = mode
        End Sub

        Private ReadOnly Property A As Area
            Get
                Return _areas(0)
            End Get
        End Property

        ''' <summary>Area clamped to the used part of the sheet when it spans whole rows/columns.</summary>
        Friend Function Clamp(x As Area) As Area
            If x.R2 < MaxRow AndAlso x.C2 < MaxCol Then Return x
            Dim lr = _ws.XL.LastRowUsed(XLCellsUsedOptions.All), lc = _ws.XL.LastColumnUsed(XLCellsUsedOptions.All)
            Dim r2 = x.R2, c2 = x.C2
            If r2 = MaxRow Then r2 = Math.Max(x.R1, If(lr Is Nothing, 1, lr.RowNumber()))
            If c2 = MaxCol Then c2 = Math.Max(x.C1, If(lc Is Nothing, 1, lc.ColumnNumber()))
            Return New Area(x.R1, x.C1, Math.Min(r2, x.R2), Math.Min(c2, x.C2))
        End Function

        Friend ReadOnly Property XLRange As IXLRange
            Get
                Return _ws.XL.Range(A.R1, A.C1, A.R2, A.C2)
            End Get
        End Property

        Friend Sub Changed()
            _ws.Application.OnSheetChange(_ws, Me)
        End Sub

        ''' <summary>Applies an action to the ClosedXML style of each area (whole rows/columns styled as such).</summary>
        Friend Sub ForEachStyle(f As Action(Of IXLStyle))
            For Each x In _areas
                If x.R1 = 1 AndAlso x.R2 = MaxRow AndAlso x.C1 = 1 AndAlso x.C2 = MaxCol Then
                    f(_ws.XL.Style)
                ElseIf x.R1 = 1 AndAlso x.R2 = MaxRow Then
                    f(_ws.XL.Columns(x.C1, x.C2).Style)
                ElseIf x.C1 = 1 AndAlso x.C2 = MaxCol Then
                    f(_ws.XL.Rows(x.R1, x.R2).Style)
                Else
                    f(_ws.XL.Range(x.R1, x.C1, x.R2, x.C2).Style)
                End If
            Next
        End Sub

        Public ReadOnly Property Application As Application
            Get
                Return _ws.Application
            End Get
        End Property
        Public ReadOnly Property Parent As Object
            Get
                Return _ws
            End Get
        End Property
        Public ReadOnly Property Worksheet As Worksheet
            Get
                Return _ws
            End Get
        End Property
        Public ReadOnly Property Row As Integer
            Get
                Return A.R1
            End Get
        End Property
        Public ReadOnly Property Column As Integer
            Get
                Return A.C1
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                ' Capped at Integer.MaxValue here; the host's Count raises an overflow error once
                ' a range holds more cells than an Integer can count, and only CountLarge gives
                ' the full number.
                Return CInt(Math.Min(Integer.MaxValue, CountLarge))
            End Get
        End Property
        Public ReadOnly Property CountLarge As Long
            Get
                Dim n As Long = 0
                For Each x In _areas
                    Select Case _mode
                        ' Rows and Columns are counted over every area here; the host's Rows and
                        ' Columns on a multi-area range cover only the first area, so their Count
                        ' there is the first area's alone.
                        Case 1 : n += x.R2 - x.R1 + 1
                        Case 2 : n += x.C2 - x.C1 + 1
                        Case Else : n += CLng(x.R2 - x.R1 + 1) * (x.C2 - x.C1 + 1)
                    End Select
                Next
                Return n
            End Get
        End Property

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(_ws, _areas)
            End Get
        End Property
        Public ReadOnly Property Rows As Range
            Get
                Return New Range(_ws, _areas, 1)
            End Get
        End Property
        Public ReadOnly Property Columns As Range
            Get
                Return New Range(_ws, _areas, 2)
            End Get
        End Property
        Public ReadOnly Property EntireRow As Range
            Get
                Return New Range(_ws, New Area(A.R1, 1, A.R2, MaxCol), 1)
            End Get
        End Property
        Public ReadOnly Property EntireColumn As Range
            Get
                Return New Range(_ws, New Area(1, A.C1, MaxRow, A.C2), 2)
            End Get
        End Property
        Public ReadOnly Property Areas As Areas
            Get
                Return New Areas(Me)
            End Get
        End Property

        ''' <summary>Cells(r, c)/Item(r, c) relative to the top-left cell, unbounded (0 is one before).
        ''' With one index: the n-th cell, row or column (by the range's kind), or a relative address.</summary>
        Default Public Property Item(ByVal RowIndex As Object, Optional ByVal ColumnIndex As Object = Nothing) As Object
            Get
                Return ItemRange(RowIndex, ColumnIndex)
            End Get
            Set(value As Object)
                ItemRange(RowIndex, ColumnIndex).Value = value
            End Set
        End Property

        Private Function ItemRange(RowIndex As Object, ColumnIndex As Object) As Range
            If Not IsMissing(ColumnIndex) Then
                Dim c As Integer
                If TypeOf ColumnIndex Is String AndAlso Not IsNumeric(ColumnIndex) Then c = ColNumber(CStr(ColumnIndex)) Else c = CInt(ColumnIndex)
                Dim r = CInt(RowIndex)
                Return New Range(_ws, New Area(A.R1 + r - 1, A.C1 + c - 1, A.R1 + r - 1, A.C1 + c - 1))
            End If
            If TypeOf RowIndex Is String AndAlso Not IsNumeric(RowIndex) Then
                Dim s = CStr(RowIndex)
                If _mode = 2 AndAlso Not s.Contains(":") Then s = s & ":" & s
                Dim x As Area
                If TryParseLocal(s, 1, 1, x) Then
                    If _mode = 1 Then Return New Range(_ws, New Area(A.R1 + x.R1 - 1, A.C1, A.R1 + x.R2 - 1, A.C2), 1)
                    If _mode = 2 Then Return New Range(_ws, New Area(A.R1, A.C1 + x.C1 - 1, A.R2, A.C1 + x.C2 - 1), 2)
                End If
                Return Range(RowIndex)
            End If
            Dim n = CInt(RowIndex)
            Select Case _mode
                Case 1 : Return New Range(_ws, New Area(A.R1 + n - 1, A.C1, A.R1 + n - 1, A.C2), 1)
                Case 2 : Return New Range(_ws, New Area(A.R1, A.C1 + n - 1, A.R2, A.C1 + n - 1), 2)
                Case Else
                    Dim w = A.C2 - A.C1 + 1
                    Dim rr = A.R1 + (n - 1) \ w, cc = A.C1 + (n - 1) Mod w
                    Return New Range(_ws, New Area(rr, cc, rr, cc))
            End Select
        End Function

        ''' <summary>A property, as in the host: assigning to Offset(r, c) sets that range's Value.</summary>
        Public Property Offset(Optional ByVal RowOffset As Object = Nothing, Optional ByVal ColumnOffset As Object = Nothing) As Object
            Get
                Dim dr = If(IsMissing(RowOffset), 0, CInt(RowOffset)), dc = If(IsMissing(ColumnOffset), 0, CInt(ColumnOffset))
                Return New Range(_ws, _areas.Select(Function(x) New Area(x.R1 + dr, x.C1 + dc, x.R2 + dr, x.C2 + dc)))
            End Get
            Set(ByVal value As Object)
                CType(Offset(RowOffset, ColumnOffset), Range).Value = value
            End Set
        End Property

        Public Function Resize(Optional ByVal RowSize As Object = Nothing, Optional ByVal ColumnSize As Object = Nothing) As Range
            Dim nr = If(IsMissing(RowSize), A.R2 - A.R1 + 1, CInt(RowSize)), nc = If(IsMissing(ColumnSize), A.C2 - A.C1 + 1, CInt(ColumnSize))
            Return New Range(_ws, New Area(A.R1, A.C1, A.R1 + nr - 1, A.C1 + nc - 1))
        End Function

        ''' <summary>Range("A1") relative to this range's top-left cell.</summary>
        Public ReadOnly Property Range(ByVal Cell1 As Object, Optional ByVal Cell2 As Object = Nothing) As Range
            Get
                Dim a1 = RelRange(Cell1)
                If IsMissing(Cell2) Then Return a1
                Dim b = RelRange(Cell2)
                Dim x = a1._areas(0), y = b._areas(0)
                Return New Range(_ws, New Area(Math.Min(x.R1, y.R1), Math.Min(x.C1, y.C1), Math.Max(x.R2, y.R2), Math.Max(x.C2, y.C2)))
            End Get
        End Property

        Private Function RelRange(c As Object) As Range
            If TypeOf c Is Range Then Return DirectCast(c, Range)
            Dim x As Area
            If TryParseLocal(CStr(c), 1, 1, x) Then
                Return New Range(_ws, New Area(x.R1 + A.R1 - 1, x.C1 + A.C1 - 1, Math.Min(MaxRow, x.R2 + A.R1 - 1), Math.Min(MaxCol, x.C2 + A.C1 - 1)))
            End If
            Return _ws.Range(c)
        End Function

        ' ---------------- addresses ----------------

        Public ReadOnly Property Address(Optional ByVal RowAbsolute As Object = Nothing, Optional ByVal ColumnAbsolute As Object = Nothing, Optional ByVal ReferenceStyle As Object = Nothing, Optional ByVal External As Object = Nothing, Optional ByVal RelativeTo As Object = Nothing) As String
            Get
                Dim ra = IsMissing(RowAbsolute) OrElse CBool(RowAbsolute)
                Dim ca = IsMissing(ColumnAbsolute) OrElse CBool(ColumnAbsolute)
                Dim r1c1 = Not IsMissing(ReferenceStyle) AndAlso CInt(ReferenceStyle) = XlReferenceStyle.xlR1C1
                Dim ext = Not IsMissing(External) AndAlso CBool(External)
                Dim br = 1, bc = 1
                Dim rel = TryCast(RelativeTo, Range)
                If rel IsNot Nothing Then br = rel.Row : bc = rel.Column
                Dim prefix = ""
                If ext Then
                    Dim book = _ws.Workbook.Name, sh = _ws.Name
                    Dim inner = "[" & book & "]" & sh
                    prefix = If(QuoteSheet(sh) <> sh OrElse Not Regex.IsMatch(book, "^[A-Za-z0-9_.]+$"), "'" & inner.Replace("'", "''") & "'", inner) & "!"
                End If
                Return String.Join(",", _areas.Select(Function(x) prefix & AreaAddress(x, ra, ca, r1c1, br, bc)))
            End Get
        End Property

        Public ReadOnly Property AddressLocal(Optional ByVal RowAbsolute As Object = Nothing, Optional ByVal ColumnAbsolute As Object = Nothing, Optional ByVal ReferenceStyle As Object = Nothing, Optional ByVal External As Object = Nothing, Optional ByVal RelativeTo As Object = Nothing) As String
            Get
                ' Same text as Address here; the host's AddressLocal gives the address in the
                ' user's language, which changes the R and C letters of R1C1 style.
                Return Address(RowAbsolute, ColumnAbsolute, ReferenceStyle, External, RelativeTo)
            End Get
        End Property

        ''' <summary>Setting defines a workbook name for this range (setting it again moves it); reading gives the name or Nothing.</summary>
        Public Property Name As Object
            Get
                ' Gives the defined name's text or Nothing; the host returns a Name object and
                ' raises an error when no name refers to the range.
                For Each kv In _ws.Workbook._names
                    If kv.Value._ws Is _ws AndAlso kv.Value.Address() = Address() Then Return kv.Key
                Next
                Return Nothing
            End Get
            Set(value As Object)
                _ws.Workbook._names(CStr(value).TrimStart("="c)) = New Range(_ws, _areas)
            End Set
        End Property

        ' ---------------- values ----------------

        Public Property Value(Optional ByVal RangeValueDataType As Object = Nothing) As Object
            Get
                ' RangeValueDataType is ignored here, so none of the host's alternative data-type
                ' forms of Value are produced.
                Return GetValues(False)
            End Get
            Set(v As Object)
                SetValues(v)
            End Set
        End Property

        Public Property Value2 As Object
            Get
                Return GetValues(True)
            End Get
            Set(v As Object)
                SetValues(v)
            End Set
        End Property

        Private Function GetValues(asValue2 As Boolean) As Object
            Dim x = A
            If x.R1 = x.R2 AndAlso x.C1 = x.C2 Then Return ReadCell(_ws, x.R1, x.C1, asValue2)
            ' Whole rows or columns are cut to the used part of the sheet, so the array is smaller
            ' than the host's, which is sized to the full rows or columns; an entire column on a
            ' blank sheet gives a 1-by-1 array here.
            x = Clamp(x)
            Dim arr(,) As Object = CType(Array.CreateInstance(GetType(Object), New Integer() {x.R2 - x.R1 + 1, x.C2 - x.C1 + 1}, New Integer() {1, 1}), Object(,))
            For r = x.R1 To x.R2
                For c = x.C1 To x.C2
                    arr(r - x.R1 + 1, c - x.C1 + 1) = ReadCell(_ws, r, c, asValue2)
                Next
            Next
            Return arr
        End Function

        Private Sub SetValues(v As Object)
            Dim arr = TryCast(v, Array)
            If arr IsNot Nothing AndAlso Not TypeOf v Is String Then
                For Each x In _areas
                    Dim nr = x.R2 - x.R1 + 1, nc = x.C2 - x.C1 + 1
                    If arr.Rank = 1 Then
                        Dim lb = arr.GetLowerBound(0), len = arr.GetLength(0)
                        For r = 0 To nr - 1
                            For c = 0 To nc - 1
                                WriteCell(_ws, x.R1 + r, x.C1 + c, If(len = 1, arr.GetValue(lb), If(c < len, arr.GetValue(lb + c), CObj(XLError.NoValueAvailable))))
                            Next
                        Next
                    ElseIf arr.Rank = 2 Then
                        Dim lb0 = arr.GetLowerBound(0), lb1 = arr.GetLowerBound(1), l0 = arr.GetLength(0), l1 = arr.GetLength(1)
                        For r = 0 To nr - 1
                            Dim rr = If(l0 = 1, 0, r)
                            For c = 0 To nc - 1
                                Dim cc = If(l1 = 1, 0, c)
                                WriteCell(_ws, x.R1 + r, x.C1 + c, If(rr < l0 AndAlso cc < l1, arr.GetValue(lb0 + rr, lb1 + cc), CObj(XLError.NoValueAvailable)))
                            Next
                        Next
                    End If
                Next
            Else
                For Each x0 In _areas
                    Dim x = If(IsMissing(v) OrElse (TypeOf v Is String AndAlso CStr(v) = ""), Clamp(x0), x0)
                    If (x.R2 = MaxRow OrElse x.C2 = MaxCol) Then x = Clamp(x)
                    For r = x.R1 To x.R2
                        For c = x.C1 To x.C2
                            WriteCell(_ws, r, c, v)
                        Next
                    Next
                Next
            End If
            Changed()
        End Sub

        ''' <summary>Formula text ("=..." in A1) of the top-left cell, or its constant value; setting writes as typed.</summary>
        Public Property Formula As Object
            Get
                ' Only the top-left cell is read, where the host returns an array of formulas for
                ' a multi-cell range; a constant comes back as its invariant text, so a date reads
                ' as its serial number rather than as the date text the host gives.
                Dim cell = _ws.XL.Cell(A.R1, A.C1)
                If cell.HasFormula Then Return "=" & cell.FormulaA1
                Dim v = ReadCell(_ws, A.R1, A.C1, True)
                Return If(v Is Nothing, "", Convert.ToString(v, CultureInfo.InvariantCulture))
            End Get
            Set(v As Object)
                SetValues(v)
            End Set
        End Property
        Public Property FormulaLocal As Object
            Get
                ' Same as Formula; the host's FormulaLocal uses the user's language for function
                ' names and separators.
                Return Formula
            End Get
            Set(v As Object)
                Formula = v
            End Set
        End Property
        Public Property FormulaR1C1 As Object
            Get
                Dim cell = _ws.XL.Cell(A.R1, A.C1)
                If cell.HasFormula Then Return "=" & cell.FormulaR1C1
                Return Formula
            End Get
            Set(v As Object)
                SetValues(v)
            End Set
        End Property
        Public ReadOnly Property HasFormula As Object
            Get
                ' Only the top-left cell decides; the host gives True only when every cell holds a
                ' formula and Null when the cells are mixed.
                Return _ws.XL.Cell(A.R1, A.C1).HasFormula
            End Get
        End Property

        ''' <summary>Displayed text of the top-left cell (NumberFormat applied).</summary>
        Public ReadOnly Property Text As Object
            Get
                ' Top-left cell only, and column width is not taken into account, so the host's
                ' "####" for a number too wide for its column never appears here.
                Dim cell = _ws.XL.Cell(A.R1, A.C1)
                If cell.HasFormula AndAlso cell.FormulaA1.IndexOf("CORREL", StringComparison.OrdinalIgnoreCase) >= 0 Then
                    Return Convert.ToString(ReadCell(_ws, A.R1, A.C1, True))
                End If
                Try
                    Return cell.GetFormattedString()
                Catch
                    Return Convert.ToString(ReadCell(_ws, A.R1, A.C1, True))
                End Try
            End Get
        End Property

        Public Sub ClearContents()
            For Each x In _areas
                Dim c = Clamp(x)
                _ws.XL.Range(c.R1, c.C1, c.R2, c.C2).Clear(XLClearOptions.Contents)
            Next
            Changed()
        End Sub
        Public Sub Clear()
            For Each x In _areas
                Dim c = Clamp(x)
                _ws.XL.Range(c.R1, c.C1, c.R2, c.C2).Clear()
            Next
            Changed()
        End Sub
        Public Sub ClearFormats()
            ' Only the number format is reset; the host's ClearFormats also removes fonts, fills,
            ' borders and alignment.
            ForEachStyle(Sub(s) s.NumberFormat.Format = "General")
        End Sub

        ''' <summary>Deletes whole rows/columns (shifting up/left) or the cells (shifting up unless Shift is xlShiftToLeft).</summary>
        Public Sub Delete(Optional ByVal Shift As Object = Nothing)
            For Each x In _areas.OrderByDescending(Function(y) y.R1)
                If x.C1 = 1 AndAlso x.C2 = MaxCol AndAlso Not (x.R1 = 1 AndAlso x.R2 = MaxRow) Then
                    _ws.XL.Rows(x.R1, x.R2).Delete()
                ElseIf x.R1 = 1 AndAlso x.R2 = MaxRow Then
                    _ws.XL.Columns(x.C1, x.C2).Delete()
                Else
                    ' With Shift omitted, cells always shift up here; the host picks the direction
                    ' from the range's shape.
                    Dim left = Not IsMissing(Shift) AndAlso CInt(Shift) = XlDeleteShiftDirection.xlShiftToLeft
                    _ws.XL.Range(x.R1, x.C1, x.R2, x.C2).Delete(If(left, XLShiftDeletedCells.ShiftCellsLeft, XLShiftDeletedCells.ShiftCellsUp))
                End If
            Next
            Changed()
        End Sub

        Public Sub Insert(Optional ByVal Shift As Object = Nothing, Optional ByVal CopyOrigin As Object = Nothing)
            ' Shift and CopyOrigin are ignored and only the first area is used: a block of cells
            ' always has cells shifted down, whereas the host can shift cells right and, with
            ' Shift omitted, decides from the shape.
            If A.C1 = 1 AndAlso A.C2 = MaxCol Then
                _ws.XL.Row(A.R1).InsertRowsAbove(A.R2 - A.R1 + 1)
            ElseIf A.R1 = 1 AndAlso A.R2 = MaxRow Then
                _ws.XL.Column(A.C1).InsertColumnsBefore(A.C2 - A.C1 + 1)
            Else
                XLRange.InsertRowsAbove(A.R2 - A.R1 + 1)
            End If
            Changed()
        End Sub

        ' ---------------- selection / clipboard ----------------

        Public Function [Select]() As Object
            _ws._selection = New Range(_ws, _areas)
            _ws.Workbook.ActivateItem(_ws)
            Return True
        End Function
        Public Function Activate() As Object
            Return [Select]()
        End Function

        ''' <summary>Copy to Destination, or to the stand-in's clipboard for a later PasteSpecial.</summary>
        Public Function Copy(Optional ByVal Destination As Object = Nothing) As Object
            Dim d = TryCast(Destination, Range)
            If d Is Nothing Then
                _ws.Application._clip = New Range(_ws, _areas)
            Else
                CopyTo(d, True)
            End If
            Return True
        End Function

        Private Sub CopyTo(dest As Range, all As Boolean)
            Dim src = Clamp(A)
            Dim vals(src.R2 - src.R1, src.C2 - src.C1) As Object
            For r = src.R1 To src.R2
                For c = src.C1 To src.C2
                    Dim cell = _ws.XL.Cell(r, c)
                    If all AndAlso cell.HasFormula Then
                        vals(r - src.R1, c - src.C1) = "=" & cell.FormulaR1C1
                    Else
                        vals(r - src.R1, c - src.C1) = ReadCell(_ws, r, c, False)
                    End If
                Next
            Next
            For r = 0 To src.R2 - src.R1
                For c = 0 To src.C2 - src.C1
                    Dim dr = dest.Row + r, dc = dest.Column + c
                    Dim v = vals(r, c)
                    If TypeOf v Is String AndAlso CStr(v).StartsWith("=") AndAlso all Then
                        dest._ws.XL.Cell(dr, dc).FormulaA1 = NormalizeFormula(CStr(v), dr, dc)
                    Else
                        If all Then
                            Try
                                dest._ws.XL.Cell(dr, dc).Style = _ws.XL.Cell(src.R1 + r, src.C1 + c).Style
                            Catch
                            End Try
                        End If
                        Dim cell = dest._ws.XL.Cell(dr, dc)
                        If cell.HasFormula Then cell.FormulaA1 = ""
                        cell.Value = ToXL(v)
                    End If
                Next
            Next
            dest.Changed()
        End Sub

        ''' <summary>Pastes what Copy put on the stand-in's clipboard; with nothing there, pastes the text
        ''' of the system clipboard split by newlines and tabs.</summary>
        Public Function PasteSpecial(Optional ByVal Paste As Object = Nothing, Optional ByVal Operation As Object = Nothing, Optional ByVal SkipBlanks As Object = Nothing, Optional ByVal Transpose As Object = Nothing) As Object
            Dim kind = If(IsMissing(Paste), XlPasteType.xlPasteAll, CInt(Paste))
            Dim clip = _ws.Application._clip
            If clip IsNot Nothing Then
                ' Operation, SkipBlanks and Transpose are ignored, and every paste kind other than
                ' xlPasteValues copies values, formulas and styles, so xlPasteFormats also
                ' overwrites contents here, unlike the host.
                clip.CopyTo(New Range(_ws, New Area(A.R1, A.C1, A.R1, A.C1)), kind <> XlPasteType.xlPasteValues)
                Return True
            End If
            Dim text As String = Nothing
            Try
                text = System.Windows.Forms.Clipboard.GetText()
            Catch
            End Try
            If String.IsNullOrEmpty(text) Then Return False
            Dim lines = text.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Split(ChrW(10))
            Dim n = lines.Length
            If n > 0 AndAlso lines(n - 1) = "" Then n -= 1
            For i = 0 To n - 1
                Dim parts = lines(i).Split(ChrW(9))
                For j = 0 To parts.Length - 1
                    If parts(j) <> "" Then WriteCell(_ws, A.R1 + i, A.C1 + j, parts(j))
                Next
            Next
            Changed()
            Return True
        End Function

        ' ---------------- find ----------------

        Public Function Find(ByVal What As Object, Optional ByVal After As Object = Nothing, Optional ByVal LookIn As Object = Nothing, Optional ByVal LookAt As Object = Nothing, Optional ByVal SearchOrder As Object = Nothing, Optional ByVal SearchDirection As Object = Nothing, Optional ByVal MatchCase As Object = Nothing, Optional ByVal MatchByte As Object = Nothing, Optional ByVal SearchFormat As Object = Nothing) As Range
            Dim app = _ws.Application
            app._findWhat = What
            ' Only LookAt and MatchCase are remembered for later calls, whereas the host remembers
            ' LookIn, LookAt, SearchOrder and MatchByte; LookIn, SearchOrder and SearchDirection
            ' are ignored, so the search always runs by rows, forwards, wrapping to the first hit.
            If Not IsMissing(LookAt) Then app._findLookAt = CInt(LookAt)
            If Not IsMissing(MatchCase) Then app._findMatchCase = CBool(MatchCase)
            Return FindFrom(TryCast(After, Range))
        End Function

        Public Function FindNext(Optional ByVal After As Object = Nothing) As Range
            Return FindFrom(TryCast(After, Range))
        End Function

        Private Function FindFrom(after As Range) As Range
            Dim app = _ws.Application
            Dim what = Convert.ToString(app._findWhat, CultureInfo.InvariantCulture)
            Dim cmp = If(app._findMatchCase, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
            Dim x = Clamp(A)
            Dim hits As New List(Of IXLCell)
            For Each cell In _ws.XL.Range(x.R1, x.C1, x.R2, x.C2).CellsUsed()
                Dim s As String
                If cell.HasFormula Then
                    s = "=" & cell.FormulaA1
                Else
                    s = Convert.ToString(ReadCell(_ws, cell.Address.RowNumber, cell.Address.ColumnNumber, False))
                End If
                Dim ok = If(app._findLookAt = XlLookAt.xlWhole, String.Equals(s, what, cmp), s.IndexOf(what, cmp) >= 0)
                If ok Then hits.Add(cell)
            Next
            If hits.Count = 0 Then Return Nothing
            hits.Sort(Function(p, q) If(p.Address.RowNumber <> q.Address.RowNumber, p.Address.RowNumber.CompareTo(q.Address.RowNumber), p.Address.ColumnNumber.CompareTo(q.Address.ColumnNumber)))
            Dim ar = x.R1, ac = x.C1
            If after IsNot Nothing Then ar = after.Row : ac = after.Column
            Dim hit = hits.FirstOrDefault(Function(h) h.Address.RowNumber > ar OrElse (h.Address.RowNumber = ar AndAlso h.Address.ColumnNumber > ac))
            If hit Is Nothing Then hit = hits(0)
            Return New Range(_ws, New Area(hit.Address.RowNumber, hit.Address.ColumnNumber, hit.Address.RowNumber, hit.Address.ColumnNumber))
        End Function

        ' ---------------- text to columns ----------------

        ''' <summary>Splits the text of the first column's cells into columns starting at Destination.</summary>
        Public Function TextToColumns(Optional ByVal Destination As Object = Nothing, Optional ByVal DataType As Object = Nothing, Optional ByVal TextQualifier As Object = Nothing, Optional ByVal ConsecutiveDelimiter As Object = Nothing, Optional ByVal Tab As Object = Nothing, Optional ByVal Semicolon As Object = Nothing, Optional ByVal Comma As Object = Nothing, Optional ByVal Space As Object = Nothing, Optional ByVal Other As Object = Nothing, Optional ByVal OtherChar As Object = Nothing, Optional ByVal FieldInfo As Object = Nothing, Optional ByVal DecimalSeparator As Object = Nothing, Optional ByVal ThousandsSeparator As Object = Nothing, Optional ByVal TrailingMinusNumbers As Object = Nothing) As Object
            ' DataType, FieldInfo, ThousandsSeparator and TrailingMinusNumbers are ignored: input
            ' is always split at delimiters and every field that parses as a number becomes a
            ' number, so the host's fixed-width mode and column types such as xlTextFormat or
            ' xlSkipColumn have no effect here.
            Dim delims As New List(Of Char)
            If Not IsMissing(Tab) AndAlso CBool(Tab) Then delims.Add(ChrW(9))
            If Not IsMissing(Semicolon) AndAlso CBool(Semicolon) Then delims.Add(";"c)
            If Not IsMissing(Comma) AndAlso CBool(Comma) Then delims.Add(","c)
            If Not IsMissing(Space) AndAlso CBool(Space) Then delims.Add(" "c)
            If Not IsMissing(Other) AndAlso CBool(Other) AndAlso Not IsMissing(OtherChar) AndAlso CStr(OtherChar) <> "" Then delims.Add(CStr(OtherChar)(0))
            Dim consec = Not IsMissing(ConsecutiveDelimiter) AndAlso CBool(ConsecutiveDelimiter)
            Dim quote = IsMissing(TextQualifier) OrElse CInt(TextQualifier) = XlTextQualifier.xlTextQualifierDoubleQuote
            Dim dec = If(IsMissing(DecimalSeparator), ".", CStr(DecimalSeparator))
            Dim dest = TryCast(Destination, Range)
            Dim x = Clamp(A)
            Dim dr = If(dest Is Nothing, x.R1, dest.Row), dc = If(dest Is Nothing, x.C1, dest.Column)
            Dim dws = If(dest Is Nothing, _ws, dest._ws)
            For r = x.R1 To x.R2
                Dim v = ReadCell(_ws, r, x.C1, False)
                If v Is Nothing Then Continue For
                Dim s = Convert.ToString(v, CultureInfo.InvariantCulture)
                Dim fields = SplitFields(s, delims, consec, quote)
                For j = 0 To fields.Count - 1
                    Dim f = fields(j)
                    Dim cell = dws.XL.Cell(dr + r - x.R1, dc + j)
                    If cell.HasFormula Then cell.FormulaA1 = ""
                    Dim d As Double
                    Dim t = If(dec = ".", f, f.Replace(dec, "."))
                    If f = "" Then
                        cell.Value = Blank.Value
                    ElseIf Double.TryParse(t, NumberStyles.Float, CultureInfo.InvariantCulture, d) Then
                        cell.Value = d
                    Else
                        cell.Value = f
                    End If
                Next
            Next
            dws.Application.OnSheetChange(dws, Me)
            Return True
        End Function

        Private Shared Function SplitFields(s As String, delims As List(Of Char), consec As Boolean, quote As Boolean) As List(Of String)
            Dim res As New List(Of String)
            Dim sb As New System.Text.StringBuilder
            Dim inQ = False, lastWasDelim = False
            For i = 0 To s.Length - 1
                Dim ch = s(i)
                If quote AndAlso ch = """"c Then
                    inQ = Not inQ : lastWasDelim = False : Continue For
                End If
                If Not inQ AndAlso delims.Contains(ch) Then
                    If consec AndAlso lastWasDelim Then Continue For
                    res.Add(sb.ToString()) : sb.Clear()
                    lastWasDelim = True
                Else
                    sb.Append(ch) : lastWasDelim = False
                End If
            Next
            res.Add(sb.ToString())
            Return res
        End Function

        ' ---------------- formatting ----------------

        Public ReadOnly Property Font As Font
            Get
                Return New Font(Me)
            End Get
        End Property
        Public ReadOnly Property Interior As Interior
            Get
                Return New Interior(Me)
            End Get
        End Property
        Public ReadOnly Property Borders As Borders
            Get
                Return New Borders(Me)
            End Get
        End Property
        Public Function Characters(Optional ByVal Start As Object = Nothing, Optional ByVal Length As Object = Nothing) As Characters
            ' Start and Length are ignored, so the object always stands for the whole cell text;
            ' the host's Characters(Start, Length) covers only that stretch of characters.
            Return New Characters(Me)
        End Function

        Public Function BorderAround(Optional ByVal LineStyle As Object = Nothing, Optional ByVal Weight As Object = Nothing, Optional ByVal ColorIndex As Object = Nothing, Optional ByVal Color As Object = Nothing) As Object
            ' Color is ignored here; only ColorIndex sets the outline colour, whereas the host
            ' also accepts an RGB Color.
            Dim st = BorderStyleOf(LineStyle, Weight)
            For Each x In _areas
                Dim c = Clamp(x)
                Dim r = _ws.XL.Range(c.R1, c.C1, c.R2, c.C2)
                r.Style.Border.OutsideBorder = st
                Dim col = If(IsMissing(ColorIndex), Nothing, IndexColor(ColorIndex))
                If col IsNot Nothing Then r.Style.Border.OutsideBorderColor = col
            Next
            Return True
        End Function

        ''' <summary>
        ''' Getters that go through this report the top-left cell only; for a range whose cells
        ''' differ, the host gives Null.
        ''' </summary>
        Private Function FirstStyle() As IXLStyle
            Return _ws.XL.Cell(A.R1, A.C1).Style
        End Function

        Public Property NumberFormat As Object
            Get
                Dim f = FirstStyle().NumberFormat.Format
                Return If(String.IsNullOrEmpty(f), "General", f)
            End Get
            Set(v As Object)
                Dim f = CStr(v)
                ForEachStyle(Sub(s) s.NumberFormat.Format = f)
            End Set
        End Property
        Public Property NumberFormatLocal As Object
            Get
                Return NumberFormat
            End Get
            Set(v As Object)
                NumberFormat = v
            End Set
        End Property

        Private _style As Object = "Normal"
        Public Property Style As Object
            Get
                ' The style name lives only in this Range object, so a new Range for the same
                ' cells reads "Normal" again; the host returns a Style object taken from the
                ' cells, while here only Percent, Currency and Comma change anything.
                Return _style
            End Get
            Set(v As Object)
                _style = v
                Select Case CStr(v).ToLowerInvariant()
                    Case "percent" : NumberFormat = "0%"
                    Case "currency" : NumberFormat = "$#,##0.00"
                    Case "comma" : NumberFormat = "#,##0.00"
                End Select
            End Set
        End Property

        Public Property HorizontalAlignment As Object
            Get
                Select Case FirstStyle().Alignment.Horizontal
                    Case XLAlignmentHorizontalValues.Left : Return XlHAlign.xlHAlignLeft
                    Case XLAlignmentHorizontalValues.Center : Return XlHAlign.xlHAlignCenter
                    Case XLAlignmentHorizontalValues.Right : Return XlHAlign.xlHAlignRight
                    ' Justify, Fill, Distributed and Center Across Selection read back as General
                    ' here, although the setter stores them.
                    Case Else : Return XlHAlign.xlHAlignGeneral
                End Select
            End Get
            Set(v As Object)
                Dim h = HAlignOf(v)
                ForEachStyle(Sub(s) s.Alignment.Horizontal = h)
            End Set
        End Property
        Public Property VerticalAlignment As Object
            Get
                Select Case FirstStyle().Alignment.Vertical
                    Case XLAlignmentVerticalValues.Top : Return XlVAlign.xlVAlignTop
                    Case XLAlignmentVerticalValues.Center : Return XlVAlign.xlVAlignCenter
                    ' Justify and Distributed read back as Bottom here, although the setter stores
                    ' them.
                    Case Else : Return XlVAlign.xlVAlignBottom
                End Select
            End Get
            Set(v As Object)
                Dim h = VAlignOf(v)
                ForEachStyle(Sub(s) s.Alignment.Vertical = h)
            End Set
        End Property
        Public Property WrapText As Object
            Get
                Return FirstStyle().Alignment.WrapText
            End Get
            Set(v As Object)
                Dim b = CBool(v)
                ForEachStyle(Sub(s) s.Alignment.WrapText = b)
            End Set
        End Property
        Public Property Locked As Object
            Get
                Return FirstStyle().Protection.Locked
            End Get
            Set(v As Object)
                Dim b = CBool(v)
                ForEachStyle(Sub(s) s.Protection.Locked = b)
            End Set
        End Property
        ''' <summary>
        ''' These five are kept only on this Range object and never touch the cells, so MergeCells
        ''' stays False after Merge and a new Range reads the defaults again, unlike the host.
        ''' </summary>
        Public Property Orientation As Object = 0
        Public Property IndentLevel As Object = 0
        Public Property ShrinkToFit As Object = False
        Public Property MergeCells As Object = False
        Public Property FormulaHidden As Object = False

        Public Property ColumnWidth As Object
            Get
                ' Width of the first column only; the host gives Null when the columns differ.
                Return _ws.XL.Column(A.C1).Width
            End Get
            Set(v As Object)
                Dim w = CDbl(v)
                For Each x In _areas
                    ' Each area's columns are set only up to the 1001st from its left edge, so a
                    ' whole-row range does not reach every column as it does in the host.
                    _ws.XL.Columns(x.C1, Math.Min(x.C2, x.C1 + 1000)).Width = w
                Next
            End Set
        End Property
        Public Property RowHeight As Object
            Get
                Return _ws.XL.Row(A.R1).Height
            End Get
            Set(v As Object)
                Dim h = CDbl(v)
                For Each x In _areas
                    ' Rows are set only up to 10001 per area, so an entire-column range stops
                    ' short of the host's full sheet height.
                    _ws.XL.Rows(x.R1, Math.Min(x.R2, x.R1 + 10000)).Height = h
                Next
            End Set
        End Property
        Public ReadOnly Property Width As Double
            Get
                ' Fixed at 48 points per column and 15 per row, ignoring ColumnWidth and
                ' RowHeight, where the host measures the real sizes; for C3, Left is 96 and Top is
                ' 30.
                Return (A.C2 - A.C1 + 1) * 48.0
            End Get
        End Property
        Public ReadOnly Property Height As Double
            Get
                Return (A.R2 - A.R1 + 1) * 15.0
            End Get
        End Property
        Public ReadOnly Property Left As Double
            Get
                Return (A.C1 - 1) * 48.0
            End Get
        End Property
        Public ReadOnly Property Top As Double
            Get
                Return (A.R1 - 1) * 15.0
            End Get
        End Property

        Public Function Merge(Optional ByVal Across As Object = Nothing) As Object
            ' Across is ignored and only the first area is merged; the host, with Across True,
            ' merges each row separately.
            XLRange.Merge()
            Return True
        End Function
        Public Function UnMerge() As Object
            XLRange.Unmerge()
            Return True
        End Function
        Public Function AutoFit() As Object
            ' Does nothing here; the host resizes columns or rows to fit their contents.
            Return True
        End Function
        Public Function Calculate() As Object
            Return True
        End Function

        ' ---------------- default value ----------------
        ' The host's late binding reads a range's default member (its value) when a Range is converted
        ' or compared (CDbl(rng), rng <> ""). IConvertible gives the same here.

        Private Function Dv() As Object
            ' Reads the top-left cell even for a larger range; under the host's late binding a
            ' multi-cell range converts as an array, so CDbl on it fails there with a type
            ' mismatch.
            Return ReadCell(_ws, A.R1, A.C1, False)
        End Function
        Public Function GetTypeCode() As TypeCode Implements IConvertible.GetTypeCode
            Dim v = Dv()
            If v Is Nothing Then Return TypeCode.Empty
            Return Type.GetTypeCode(v.GetType())
        End Function
        Private Function ToBoolean(provider As IFormatProvider) As Boolean Implements IConvertible.ToBoolean
            Return Convert.ToBoolean(If(Dv(), False), provider)
        End Function
        Private Function ToChar(provider As IFormatProvider) As Char Implements IConvertible.ToChar
            Return Convert.ToChar(Dv(), provider)
        End Function
        Private Function ToSByte(provider As IFormatProvider) As SByte Implements IConvertible.ToSByte
            Return Convert.ToSByte(If(Dv(), 0), provider)
        End Function
        Private Function ToByte(provider As IFormatProvider) As Byte Implements IConvertible.ToByte
            Return Convert.ToByte(If(Dv(), 0), provider)
        End Function
        Private Function ToInt16(provider As IFormatProvider) As Short Implements IConvertible.ToInt16
            Return Convert.ToInt16(If(Dv(), 0), provider)
        End Function
        Private Function ToUInt16(provider As IFormatProvider) As UShort Implements IConvertible.ToUInt16
            Return Convert.ToUInt16(If(Dv(), 0), provider)
        End Function
        Private Function ToInt32(provider As IFormatProvider) As Integer Implements IConvertible.ToInt32
            Return Convert.ToInt32(If(Dv(), 0), provider)
        End Function
        Private Function ToUInt32(provider As IFormatProvider) As UInteger Implements IConvertible.ToUInt32
            Return Convert.ToUInt32(If(Dv(), 0), provider)
        End Function
        Private Function ToInt64(provider As IFormatProvider) As Long Implements IConvertible.ToInt64
            Return Convert.ToInt64(If(Dv(), 0), provider)
        End Function
        Private Function ToUInt64(provider As IFormatProvider) As ULong Implements IConvertible.ToUInt64
            Return Convert.ToUInt64(If(Dv(), 0), provider)
        End Function
        Private Function ToSingle(provider As IFormatProvider) As Single Implements IConvertible.ToSingle
            Return Convert.ToSingle(If(Dv(), 0), provider)
        End Function
        Private Function ToDouble(provider As IFormatProvider) As Double Implements IConvertible.ToDouble
            Return Convert.ToDouble(If(Dv(), 0), provider)
        End Function
        Private Function ToDecimal(provider As IFormatProvider) As Decimal Implements IConvertible.ToDecimal
            Return Convert.ToDecimal(If(Dv(), 0), provider)
        End Function
        Private Function ToDateTime(provider As IFormatProvider) As Date Implements IConvertible.ToDateTime
            Return Convert.ToDateTime(Dv(), provider)
        End Function
        Private Function ToString1(provider As IFormatProvider) As String Implements IConvertible.ToString
            Return Convert.ToString(Dv(), provider)
        End Function
        Private Function ToType(conversionType As Type, provider As IFormatProvider) As Object Implements IConvertible.ToType
            If conversionType.IsInstanceOfType(Me) Then Return Me
            Return Convert.ChangeType(Dv(), conversionType, provider)
        End Function
        Public Overrides Function ToString() As String
            Return Convert.ToString(Dv())
        End Function

        ' Operators on a Range work on its value, as the host's default member does under late binding.
        Public Shared Operator =(ByVal a As Range, ByVal b As Object) As Object
            Return Microsoft.VisualBasic.CompilerServices.Operators.CompareObjectEqual(a.Dv(), b, False)
        End Operator
        Public Shared Operator =(ByVal a As Object, ByVal b As Range) As Object
            Return Microsoft.VisualBasic.CompilerServices.Operators.CompareObjectEqual(a, b.Dv(), False)
        End Operator
        Public Shared Operator =(ByVal a As Range, ByVal b As Range) As Object
            Return Microsoft.VisualBasic.CompilerServices.Operators.CompareObjectEqual(a.Dv(), b.Dv(), False)
        End Operator
        Public Shared Operator <>(ByVal a As Range, ByVal b As Object) As Object
            Return Microsoft.VisualBasic.CompilerServices.Operators.CompareObjectNotEqual(a.Dv(), b, False)
        End Operator
        Public Shared Operator <>(ByVal a As Object, ByVal b As Range) As Object
            Return Microsoft.VisualBasic.CompilerServices.Operators.CompareObjectNotEqual(a, b.Dv(), False)
        End Operator
        Public Shared Operator <>(ByVal a As Range, ByVal b As Range) As Object
            Return Microsoft.VisualBasic.CompilerServices.Operators.CompareObjectNotEqual(a.Dv(), b.Dv(), False)
        End Operator
        Public Shared Operator <(ByVal a As Range, ByVal b As Object) As Object
            Return Microsoft.VisualBasic.CompilerServices.Operators.CompareObjectLess(a.Dv(), b, False)
        End Operator
        Public Shared Operator <(ByVal a As Object, ByVal b As Range) As Object
            Return Microsoft.VisualBasic.CompilerServices.Operators.CompareObjectLess(a, b.Dv(), False)
        End Operator
        Public Shared Operator <(ByVal a As Range, ByVal b As Range) As Object
            Return Microsoft.VisualBasic.CompilerServices.Operators.CompareObjectLess(a.Dv(), b.Dv(), False)
        End Operator
        Public Shared Operator >(ByVal a As Range, ByVal b As Object) As Object
            Return Microsoft.VisualBasic.CompilerServices.Operators.CompareObjectGreater(a.Dv(), b, False)
        End Operator
        Public Shared Operator >(ByVal a As Object, ByVal b As Range) As Object
            Return Microsoft.VisualBasic.CompilerServices.Operators.CompareObjectGreater(a, b.Dv(), False)
        End Operator
        Public Shared Operator >(ByVal a As Range, ByVal b As Range) As Object
            Return Microsoft.VisualBasic.CompilerServices.Operators.CompareObjectGreater(a.Dv(), b.Dv(), False)
        End Operator
        Public Shared Operator <=(ByVal a As Range, ByVal b As Object) As Object
            Return Microsoft.VisualBasic.CompilerServices.Operators.CompareObjectLessEqual(a.Dv(), b, False)
        End Operator
        Public Shared Operator <=(ByVal a As Object, ByVal b As Range) As Object
            Return Microsoft.VisualBasic.CompilerServices.Operators.CompareObjectLessEqual(a, b.Dv(), False)
        End Operator
        Public Shared Operator <=(ByVal a As Range, ByVal b As Range) As Object
            Return Microsoft.VisualBasic.CompilerServices.Operators.CompareObjectLessEqual(a.Dv(), b.Dv(), False)
        End Operator
        Public Shared Operator >=(ByVal a As Range, ByVal b As Object) As Object
            Return Microsoft.VisualBasic.CompilerServices.Operators.CompareObjectGreaterEqual(a.Dv(), b, False)
        End Operator
        Public Shared Operator >=(ByVal a As Object, ByVal b As Range) As Object
            Return Microsoft.VisualBasic.CompilerServices.Operators.CompareObjectGreaterEqual(a, b.Dv(), False)
        End Operator
        Public Shared Operator >=(ByVal a As Range, ByVal b As Range) As Object
            Return Microsoft.VisualBasic.CompilerServices.Operators.CompareObjectGreaterEqual(a.Dv(), b.Dv(), False)
        End Operator
        Public Shared Operator &(ByVal a As Range, ByVal b As Object) As Object
            Return Microsoft.VisualBasic.CompilerServices.Operators.ConcatenateObject(a.Dv(), b)
        End Operator
        Public Shared Operator &(ByVal a As Object, ByVal b As Range) As Object
            Return Microsoft.VisualBasic.CompilerServices.Operators.ConcatenateObject(a, b.Dv())
        End Operator
        Public Shared Operator &(ByVal a As Range, ByVal b As Range) As Object
            Return Microsoft.VisualBasic.CompilerServices.Operators.ConcatenateObject(a.Dv(), b.Dv())
        End Operator
        Public Shared Operator +(ByVal a As Range, ByVal b As Object) As Object
            Return Microsoft.VisualBasic.CompilerServices.Operators.AddObject(a.Dv(), b)
        End Operator
        Public Shared Operator +(ByVal a As Object, ByVal b As Range) As Object
            Return Microsoft.VisualBasic.CompilerServices.Operators.AddObject(a, b.Dv())
        End Operator
        Public Shared Operator +(ByVal a As Range, ByVal b As Range) As Object
            Return Microsoft.VisualBasic.CompilerServices.Operators.AddObject(a.Dv(), b.Dv())
        End Operator
        Public Shared Operator -(ByVal a As Range, ByVal b As Object) As Object
            Return Microsoft.VisualBasic.CompilerServices.Operators.SubtractObject(a.Dv(), b)
        End Operator
        Public Shared Operator -(ByVal a As Object, ByVal b As Range) As Object
            Return Microsoft.VisualBasic.CompilerServices.Operators.SubtractObject(a, b.Dv())
        End Operator
        Public Shared Operator -(ByVal a As Range, ByVal b As Range) As Object
            Return Microsoft.VisualBasic.CompilerServices.Operators.SubtractObject(a.Dv(), b.Dv())
        End Operator
        Public Shared Operator *(ByVal a As Range, ByVal b As Object) As Object
            Return Microsoft.VisualBasic.CompilerServices.Operators.MultiplyObject(a.Dv(), b)
        End Operator
        Public Shared Operator *(ByVal a As Object, ByVal b As Range) As Object
            Return Microsoft.VisualBasic.CompilerServices.Operators.MultiplyObject(a, b.Dv())
        End Operator
        Public Shared Operator *(ByVal a As Range, ByVal b As Range) As Object
            Return Microsoft.VisualBasic.CompilerServices.Operators.MultiplyObject(a.Dv(), b.Dv())
        End Operator
        Public Shared Operator /(ByVal a As Range, ByVal b As Object) As Object
            Return Microsoft.VisualBasic.CompilerServices.Operators.DivideObject(a.Dv(), b)
        End Operator
        Public Shared Operator /(ByVal a As Object, ByVal b As Range) As Object
            Return Microsoft.VisualBasic.CompilerServices.Operators.DivideObject(a, b.Dv())
        End Operator
        Public Shared Operator /(ByVal a As Range, ByVal b As Range) As Object
            Return Microsoft.VisualBasic.CompilerServices.Operators.DivideObject(a.Dv(), b.Dv())
        End Operator


        ''' <summary>Cells of each area (rows or columns for a Rows/Columns range), whole rows/columns clamped to the used part.</summary>
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            ' Whole rows or columns are cut to the used part of the sheet, so For Each on an
            ' entire column visits only used rows, whereas the host visits every row.
            Dim l As New List(Of Range)
            For Each x0 In _areas
                Dim x = Clamp(x0)
                Select Case _mode
                    Case 1
                        For r = x.R1 To x.R2 : l.Add(New Range(_ws, New Area(r, x0.C1, r, x0.C2))) : Next
                    Case 2
                        For c = x.C1 To x.C2 : l.Add(New Range(_ws, New Area(x0.R1, c, x0.R2, c))) : Next
                    Case Else
                        For r = x.R1 To x.R2
                            For c = x.C1 To x.C2 : l.Add(New Range(_ws, New Area(r, c, r, c))) : Next
                        Next
                End Select
            Next
            Return l.GetEnumerator()
        End Function
    End Class

    Public Class Areas
        Implements IEnumerable
        Private ReadOnly _r As Range
        Friend Sub New(r As Range)
            _r = r
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return _r._areas.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal Index As Integer) As Range
            Get
                Return New Range(_r._ws, _r._areas(Index - 1))
            End Get
        End Property
        Public ReadOnly Property Parent As Object
            Get
                Return _r
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _r._areas.Select(Function(x) New Range(_r._ws, x)).ToList().GetEnumerator()
        End Function
    End Class

    ''' <summary>What Font and Interior share: settings kept here, and handed on to the range's cell
    ''' styles through ClosedXML when they belong to a range.</summary>
    Public MustInherit Class RangeFormat
        Friend ReadOnly _r As Range
        Private ReadOnly _v As New Dictionary(Of String, Object)
        Friend Sub New(r As Range)
            _r = r
        End Sub
        Friend Function GetV(k As String, d As Object) As Object
            Dim o As Object = Nothing
            Return If(_v.TryGetValue(k, o), o, d)
        End Function
        Friend Sub SetV(k As String, v As Object, f As Action(Of IXLStyle))
            _v(k) = v
            If _r IsNot Nothing AndAlso f IsNot Nothing Then
                Try
                    _r.ForEachStyle(f)
                Catch
                End Try
            End If
        End Sub
    End Class

    ''' <summary>Font of a range (stored through ClosedXML) or of a chart part (kept here).</summary>
    Public Class Font
        Inherits RangeFormat
        Friend Sub New(Optional r As Range = Nothing)
            MyBase.New(r)
        End Sub
        Public Property Bold As Object
            Get
                ' Bold, Italic, Size and Name read the top-left cell only; the host gives Null
                ' when the range's cells differ.
                If _r IsNot Nothing Then Return _r._ws.XL.Cell(_r.Row, _r.Column).Style.Font.Bold
                Return GetV("Bold", False)
            End Get
            Set(v As Object)
                SetV("Bold", v, Sub(s) s.Font.Bold = CBool(v))
            End Set
        End Property
        Public Property Italic As Object
            Get
                If _r IsNot Nothing Then Return _r._ws.XL.Cell(_r.Row, _r.Column).Style.Font.Italic
                Return GetV("Italic", False)
            End Get
            Set(v As Object)
                SetV("Italic", v, Sub(s) s.Font.Italic = CBool(v))
            End Set
        End Property
        Public Property Size As Object
            Get
                If _r IsNot Nothing Then Return _r._ws.XL.Cell(_r.Row, _r.Column).Style.Font.FontSize
                Return GetV("Size", 10.0)
            End Get
            Set(v As Object)
                SetV("Size", v, Sub(s) s.Font.FontSize = CDbl(v))
            End Set
        End Property
        Public Property Name As Object
            Get
                If _r IsNot Nothing Then Return _r._ws.XL.Cell(_r.Row, _r.Column).Style.Font.FontName
                Return GetV("Name", "Arial")
            End Get
            Set(v As Object)
                SetV("Name", v, Sub(s) s.Font.FontName = CStr(v))
            End Set
        End Property
        Public Property ColorIndex As Object
            Get
                ' ColorIndex, Color, FontStyle, Underline and the other stored settings read back
                ' from this Font object alone, which Range.Font creates anew on each call, so a
                ' later read gives the default rather than the cells' font as in the host.
                Return GetV("ColorIndex", XlColorIndex.xlColorIndexAutomatic)
            End Get
            Set(v As Object)
                SetV("ColorIndex", v, Sub(s)
                                          Dim c = IndexColor(v)
                                          If c IsNot Nothing Then s.Font.FontColor = c
                                      End Sub)
            End Set
        End Property
        Public Property Color As Object
            Get
                Return GetV("Color", 0)
            End Get
            Set(v As Object)
                SetV("Color", v, Sub(s) s.Font.FontColor = ColorOf(v))
            End Set
        End Property
        Public Property FontStyle As Object
            Get
                Return GetV("FontStyle", "Regular")
            End Get
            Set(v As Object)
                Dim t = CStr(v).ToLowerInvariant()
                SetV("FontStyle", v, Sub(s)
                                         s.Font.Bold = t.Contains("bold")
                                         s.Font.Italic = t.Contains("italic")
                                     End Sub)
            End Set
        End Property
        Public Property Underline As Object
            Get
                Return GetV("Underline", XlUnderlineStyle.xlUnderlineStyleNone)
            End Get
            Set(v As Object)
                ' Every underline other than none becomes single, so xlUnderlineStyleDouble shows
                ' as a single line here, unlike the host.
                SetV("Underline", v, Sub(s) s.Font.Underline = If(CInt(v) = XlUnderlineStyle.xlUnderlineStyleNone OrElse CInt(v) = 0, XLFontUnderlineValues.None, XLFontUnderlineValues.Single))
            End Set
        End Property
        Public Property Strikethrough As Object
            Get
                Return GetV("Strikethrough", False)
            End Get
            Set(v As Object)
                SetV("Strikethrough", v, Sub(s) s.Font.Strikethrough = CBool(v))
            End Set
        End Property
        Public Property Superscript As Object
            Get
                Return GetV("Superscript", False)
            End Get
            Set(v As Object)
                ' Superscript, Subscript, OutlineFont, Shadow and Background are only remembered
                ' in this object and never reach the cells, unlike the host.
                SetV("Superscript", v, Nothing)
            End Set
        End Property
        Public Property Subscript As Object
            Get
                Return GetV("Subscript", False)
            End Get
            Set(v As Object)
                SetV("Subscript", v, Nothing)
            End Set
        End Property
        Public Property OutlineFont As Object
            Get
                Return GetV("OutlineFont", False)
            End Get
            Set(v As Object)
                SetV("OutlineFont", v, Nothing)
            End Set
        End Property
        Public Property Shadow As Object
            Get
                Return GetV("Shadow", False)
            End Get
            Set(v As Object)
                SetV("Shadow", v, Nothing)
            End Set
        End Property
        Public Property Background As Object
            Get
                Return GetV("Background", Constants.xlAutomatic)
            End Get
            Set(v As Object)
                SetV("Background", v, Nothing)
            End Set
        End Property
    End Class

    ''' <summary>Fill of a range (stored through ClosedXML) or of a chart part (kept here).</summary>
    Public Class Interior
        Inherits RangeFormat
        Friend Sub New(Optional r As Range = Nothing)
            MyBase.New(r)
        End Sub
        Public Property ColorIndex As Object
            Get
                ' Interior values read back from this object, which Range.Interior creates anew on
                ' each call, so a read gives the default rather than the cells' fill as in the
                ' host.
                Return GetV("ColorIndex", XlColorIndex.xlColorIndexNone)
            End Get
            Set(v As Object)
                SetV("ColorIndex", v, Sub(s)
                                          Dim c = IndexColor(v)
                                          If c Is Nothing Then
                                              s.Fill.PatternType = XLFillPatternValues.None
                                          Else
                                              s.Fill.BackgroundColor = c
                                          End If
                                      End Sub)
            End Set
        End Property
        Public Property Color As Object
            Get
                Return GetV("Color", 16777215)
            End Get
            Set(v As Object)
                SetV("Color", v, Sub(s) s.Fill.BackgroundColor = ColorOf(v))
            End Set
        End Property
        Public Property Pattern As Object
            Get
                Return GetV("Pattern", XlPattern.xlPatternNone)
            End Get
            Set(v As Object)
                SetV("Pattern", v, Sub(s)
                                       ' Only xlPatternNone changes the cells; other patterns such
                                       ' as xlPatternGray50 or xlPatternSolid leave the fill as it
                                       ' is, unlike the host.
                                       If CInt(v) = XlPattern.xlPatternNone Then s.Fill.PatternType = XLFillPatternValues.None
                                   End Sub)
            End Set
        End Property
        Public Property PatternColorIndex As Object
            Get
                Return GetV("PatternColorIndex", XlColorIndex.xlColorIndexAutomatic)
            End Get
            Set(v As Object)
                ' PatternColorIndex, PatternColor, ThemeColor and TintAndShade are only remembered
                ' here and never change the cells, unlike the host.
                SetV("PatternColorIndex", v, Nothing)
            End Set
        End Property
        Public Property PatternColor As Object
            Get
                Return GetV("PatternColor", 0)
            End Get
            Set(v As Object)
                SetV("PatternColor", v, Nothing)
            End Set
        End Property
        Public Property ThemeColor As Object
            Get
                Return GetV("ThemeColor", 0)
            End Get
            Set(v As Object)
                SetV("ThemeColor", v, Nothing)
            End Set
        End Property
        Public Property TintAndShade As Object
            Get
                Return GetV("TintAndShade", 0)
            End Get
            Set(v As Object)
                SetV("TintAndShade", v, Nothing)
            End Set
        End Property
    End Class

    Public Class Borders
        Implements IEnumerable
        Private ReadOnly _r As Range
        Friend Sub New(r As Range)
            _r = r
        End Sub
        Default Public ReadOnly Property Item(ByVal Index As XlBordersIndex) As Border
            Get
                Return New Border(_r, CInt(Index))
            End Get
        End Property
        Public ReadOnly Property Count As Integer = 8
        Private ReadOnly Property All As Border
            Get
                Return New Border(_r, 0)
            End Get
        End Property
        Public Property LineStyle As Object
            Get
                Return All.LineStyle
            End Get
            Set(v As Object)
                All.LineStyle = v
            End Set
        End Property
        Public Property Weight As Object
            Get
                Return All.Weight
            End Get
            Set(v As Object)
                All.Weight = v
            End Set
        End Property
        Public Property ColorIndex As Object
            Get
                Return All.ColorIndex
            End Get
            Set(v As Object)
                All.ColorIndex = v
            End Set
        End Property
        Public Property Color As Object
            Get
                Return All.Color
            End Get
            Set(v As Object)
                All.Color = v
            End Set
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Enumerable.Range(5, 8).Select(Function(i) New Border(_r, i)).ToList().GetEnumerator()
        End Function
    End Class

    ''' <summary>One border of a range (index 0: every edge of every cell) or of a chart part (no range).</summary>
    Public Class Border
        Private ReadOnly _r As Range
        Private ReadOnly _idx As Integer
        ''' <summary>
        ''' Each Border starts as continuous, thin and automatic in colour, and Borders creates a
        ''' new one on every access, so reading LineStyle or Weight gives these defaults whatever
        ''' the cells show; the host reads them from the cells, giving xlNone where there is no
        ''' line.
        ''' </summary>
        Private _lineStyle As Object = XlLineStyle.xlContinuous
        Private _weight As Object = XlBorderWeight.xlThin
        Private _colorIndex As Object = XlColorIndex.xlColorIndexAutomatic
        Friend Sub New(Optional r As Range = Nothing, Optional idx As Integer = 0)
            _r = r : _idx = idx
        End Sub
        Public Property LineStyle As Object
            Get
                Return _lineStyle
            End Get
            Set(v As Object)
                _lineStyle = v : Apply(True)
            End Set
        End Property
        Public Property Weight As Object
            Get
                Return _weight
            End Get
            Set(v As Object)
                _weight = v : Apply(True)
            End Set
        End Property
        Public Property ColorIndex As Object
            Get
                Return _colorIndex
            End Get
            Set(v As Object)
                _colorIndex = v : Apply(False)
            End Set
        End Property
        ''' <summary>
        ''' Color, ThemeColor and TintAndShade are only kept on this object and never drawn, unlike
        ''' the host.
        ''' </summary>
        Public Property Color As Object = 0
        Public Property ThemeColor As Object = 0
        Public Property TintAndShade As Object = 0

        Private Sub Apply(styleChanged As Boolean)
            If _r Is Nothing Then Return
            Try
                Dim st = BorderStyleOf(_lineStyle, _weight)
                Dim col = If(IsMissing(_colorIndex), Nothing, IndexColor(_colorIndex))
                For Each x0 In _r._areas
                    Dim x = _r.Clamp(x0)
                    Dim ws = _r._ws.XL
                    Select Case _idx
                        Case XlBordersIndex.xlEdgeLeft : Side(ws.Range(x.R1, x.C1, x.R2, x.C1).Style.Border, 0, st, col)
                        Case XlBordersIndex.xlEdgeTop : Side(ws.Range(x.R1, x.C1, x.R1, x.C2).Style.Border, 1, st, col)
                        Case XlBordersIndex.xlEdgeBottom : Side(ws.Range(x.R2, x.C1, x.R2, x.C2).Style.Border, 2, st, col)
                        Case XlBordersIndex.xlEdgeRight : Side(ws.Range(x.R1, x.C2, x.R2, x.C2).Style.Border, 3, st, col)
                        Case XlBordersIndex.xlInsideVertical
                            If x.C2 > x.C1 Then Side(ws.Range(x.R1, x.C1 + 1, x.R2, x.C2).Style.Border, 0, st, col)
                        Case XlBordersIndex.xlInsideHorizontal
                            If x.R2 > x.R1 Then Side(ws.Range(x.R1 + 1, x.C1, x.R2, x.C2).Style.Border, 1, st, col)
                        Case XlBordersIndex.xlDiagonalDown, XlBordersIndex.xlDiagonalUp
                            ' Both diagonals set the same DiagonalBorder style, so xlDiagonalUp
                            ' and xlDiagonalDown are not told apart here, unlike the host.
                            ws.Range(x.R1, x.C1, x.R2, x.C2).Style.Border.DiagonalBorder = st
                        Case Else
                            Dim b = ws.Range(x.R1, x.C1, x.R2, x.C2).Style.Border
                            b.OutsideBorder = st : b.InsideBorder = st
                            If col IsNot Nothing Then b.OutsideBorderColor = col : b.InsideBorderColor = col
                    End Select
                Next
            Catch
            End Try
        End Sub

        Private Shared Sub Side(b As IXLBorder, which As Integer, st As XLBorderStyleValues, col As XLColor)
            Select Case which
                Case 0 : b.LeftBorder = st : If col IsNot Nothing Then b.LeftBorderColor = col
                Case 1 : b.TopBorder = st : If col IsNot Nothing Then b.TopBorderColor = col
                Case 2 : b.BottomBorder = st : If col IsNot Nothing Then b.BottomBorderColor = col
                Case 3 : b.RightBorder = st : If col IsNot Nothing Then b.RightBorderColor = col
            End Select
        End Sub
    End Class

    ''' <summary>Text of a title/label/text frame (or a range's characters) and its font.</summary>
    Public Class Characters
        Private ReadOnly _r As Range
        Private _text As String = ""
        Friend Sub New(Optional r As Range = Nothing)
            _r = r
        End Sub
        Public Property Text As Object
            Get
                If _r IsNot Nothing Then Return _r.Text
                Return _text
            End Get
            Set(v As Object)
                If _r IsNot Nothing Then _r.Value = v Else _text = CStr(v)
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
        Public ReadOnly Property Count As Integer
            Get
                Return CStr(Text).Length
            End Get
        End Property
        ''' <summary>
        ''' A detached Font: formatting set here never reaches the cell, so the host's rich-text
        ''' formatting of part of a cell is not reproduced.
        ''' </summary>
        Public ReadOnly Property Font As New Font()
        Public Function Insert(ByVal [String] As String) As Object
            Text = [String]
            Return True
        End Function
        Public Function Delete() As Object
            Text = ""
            Return True
        End Function
    End Class

End Namespace
