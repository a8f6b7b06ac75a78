Imports System.Reflection
Imports System.Windows.Forms
Imports Microsoft.Office.Interop.Excel

' Positioning: Create Template, Run Analysis (perceptual, joint vector and ideal-point maps) and the
' interactive map, through Connect's menu handlers (Run Analysis sits behind the licence check, so
' its handler is called by reflection) and the map's chart events, dialogs answered as a user would.
Public Class PositioningTests
    ''' <summary>
    ''' xUnit makes a new instance of the class for each Fact, so every test starts its own Excel
    ''' application and its own Connect.
    ''' </summary>
    Private ReadOnly _app As New Microsoft.Office.Interop.Excel.Application()
    Private ReadOnly _connect As New ME4XL.Connect()

    Private Shared ReadOnly Brands As String() = {"Alpha", "Beta", "Gamma", "Delta", "Epsilon"}
    Private Shared ReadOnly Attributes As String() = {"Quality", "Price", "Style"}
    ' Gamma is rated exactly as Alpha.
    Private Shared ReadOnly Ratings As Double(,) = {{6, 3, 6, 2, 4}, {2, 5, 2, 6, 3}, {5, 1, 5, 3, 7}}
    ' Preferences (higher = preferred) of four respondents for the five brands.
    Private Shared ReadOnly Preferences As Double(,) = {{9, 2, 8, 1, 5}, {1, 8, 2, 9, 3}, {4, 2, 4, 3, 9}, {8, 3, 7, 2, 6}}

    Public Sub New()
        ' The tutorial reminder would open before each job.
        Microsoft.Win32.Registry.CurrentUser.CreateSubKey(ME4XL.InstallInfo.GetRegPath).SetValue("TutorialReminders", "all")
        ' Connect's handlers work on the Excel application held in its private applicationObject
        ' field, so this must run before any Click reaches a handler.
        GetType(ME4XL.Connect).GetField("applicationObject", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(_connect, _app)
    End Sub

    ' Raises a Connect menu handler with a button of the host.
    Private Sub Click(ByVal handler As String)
        ' The added button serves only as the handler's sender; the second argument, False, fills
        ' the CancelDefault slot of the Office button-click signature.
        Dim button = CType(_app.CommandBars("Cell").Controls.Add(1), Microsoft.Office.Core.CommandBarButton)
        button.Tag = "pos"
        ' The handler is private, so it is found by name with NonPublic; a misspelt name makes
        ' GetMethod return Nothing. Any exception the handler throws arrives wrapped in a
        ' TargetInvocationException.
        GetType(ME4XL.Connect).GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(_connect, New Object() {button, False})
    End Sub

    ' Creates a template through the menu: brands x attributes, respondents, kind of map.
    Private Function MakeTemplate(ByVal nBrands As Integer, ByVal nAttributes As Integer, ByVal respondents As Integer, ByVal kind As String) As Worksheet
        ' The dialog answer is queued before the click because the template form opens modally
        ' inside the handler; a Pending count of zero afterwards shows that the form actually
        ' appeared.
        Using ui As New UiDriver()
            ui.Answer(Of ME4XL.frmPositioningSetupTemplate)(Sub(f)
                                                               ' kind is the name of the map-type radio button,
                                                               ' such as "rbMapBoth" for the joint map or
                                                               ' "rbMapPerceptual".
                                                               UiDriver.Find(Of RadioButton)(f, kind).Checked = True
                                                               UiDriver.Find(Of NumericUpDown)(f, "numBrands").Value = nBrands
                                                               UiDriver.Find(Of NumericUpDown)(f, "numAttributes").Value = nAttributes
                                                               UiDriver.Find(Of NumericUpDown)(f, "numResponses").Value = respondents
                                                               f.DialogResult = DialogResult.OK
                                                           End Sub)
            Click("posTmplCommandBarButton_Click")
            Assert.Equal(0, ui.Pending)
        End Using
        ' The sheet is looked up by its fixed name in whichever workbook is active once the
        ' handler returns.
        Return CType(_app.ActiveWorkbook.Worksheets("Positioning Template"), Worksheet)
    End Function

    ' Types brand and attribute names and the ratings (attributes x brands) from C5.
    Private Shared Sub TypeRatings(ByVal ws As Worksheet)
        For j = 0 To Brands.Length - 1
            ' Brand j goes to row 4, column 3 + j, so the five brands fill C4:G4.
            ws.Cells(4, 3 + j).Value = Brands(j)
        Next
        For i = 0 To Attributes.Length - 1
            ws.Cells(5 + i, 2).Value = Attributes(i)
            For j = 0 To Brands.Length - 1
                ' Attribute i sits on row 5 + i, so Ratings(1, 3) = 6 lands in F6. Together with
                ' the labels this fills PerceptualRange B4:G7.
                ws.Cells(5 + i, 3 + j).Value = Ratings(i, j)
            Next
        Next
    End Sub

    ' A template for the joint map with ratings and preferences typed in.
    Private Function JointTemplate() As Worksheet
        ' Five brands, three attributes and four respondents on a joint map, which matches the
        ' sizes of Brands, Attributes and Preferences.
        Dim ws = MakeTemplate(5, 3, 4, "rbMapBoth")
        TypeRatings(ws)
        ' the preference table starts at row attributes + 10
        For r = 0 To 3
            For j = 0 To 4
                ' Respondent r goes to row 13 + r, below the header row 12 that repeats the brand
                ' names, which gives PreferenceRange B12:G16.
                ws.Cells(13 + r, 3 + j).Value = Preferences(r, j)
            Next
        Next
        Return ws
    End Function

    ''' <summary>
    ''' Six columns (the label column plus five brands) by four rows (the brand header plus three
    ''' attributes).
    ''' </summary>
    Private Const PerceptualRange As String = "'Positioning Template'!$B$4:$G$7"
    ''' <summary>
    ''' The header row plus four respondent rows, with the same six columns.
    ''' </summary>
    Private Const PreferenceRange As String = "'Positioning Template'!$B$12:$G$16"

    ' Runs the analysis: the setup dialog (adjusted by setup), then the range prompts answered with
    ' the given addresses, then the expected message boxes.
    Private Function RunAnalysis(ByVal setup As Action(Of Form), ByVal ranges As String(), Optional ByVal messages As Integer = 0) As List(Of String)
        Using ui As New UiDriver()
            ui.Answer(Of ME4XL.frmPositioningSetup)(Sub(f)
                                                       ' Two dimensions are always chosen first; setup runs
                                                       ' afterwards, so a test can change further options
                                                       ' such as the preference model.
                                                       UiDriver.Find(Of RadioButton)(f, "rb2dim").Checked = True
                                                       If setup IsNot Nothing Then setup(f)
                                                       f.DialogResult = DialogResult.OK
                                                   End Sub)
            ' Range prompts are answered in the order given, the perceptual range first and the
            ' preference range second when there are two.
            For Each address In ranges
                ui.AnswerNamed("RangeInputDialog", Sub(f)
                                                       UiDriver.Find(Of TextBox)(f, "txtAddress").Text = address
                                                       UiDriver.Find(Of Button)(f, "btnOK").PerformClick()
                                                   End Sub)
            Next
            ' messages is the number of message boxes the run is expected to show; each one is
            ' answered in turn.
            For k = 1 To messages
                ui.AnswerMessage()
            Next
            Click("posRunCommandBarButton_Click")
            Assert.Equal(0, ui.Pending)
            ' These are the texts of the message boxes shown, which tests search for the expected
            ' error.
            Return ui.Messages
        End Using
    End Function

    Private Shared Function Num(ByVal v As Object) As Double
        Return Convert.ToDouble(v)
    End Function

    ' The MDPREF map computed here: SVD of the attribute-centred ratings (power iteration on C'C),
    ' brand j at V(j,k) s(k) / s(1), and the variance explained per dimension.
    Private Shared Function SvdMap(ByVal x As Double(,), ByRef varExpl As Double()) As Double(,)
        ' x holds p attributes by n brands, so b below is the n-by-n brand cross-product C'C.
        Dim p = x.GetLength(0), n = x.GetLength(1)
        Dim b(n - 1, n - 1) As Double
        For i = 0 To p - 1
            Dim row = i
            ' Each attribute row is centred on its mean over the brands. Quality {6,3,6,2,4} has
            ' mean 4.2 and becomes {1.8,-1.2,1.8,-2.2,-0.2}.
            Dim m = Enumerable.Range(0, n).Average(Function(j) x(row, j))
            For j = 0 To n - 1
                For k = 0 To n - 1
                    b(j, k) += (x(i, j) - m) * (x(i, k) - m)
                Next
            Next
        Next
        ' The trace of C'C is the sum of all squared centred ratings and equals the sum of its
        ' eigenvalues, so lambda / total is each dimension's share of variance.
        Dim total = Enumerable.Range(0, n).Sum(Function(j) b(j, j))
        Dim coords(n - 1, 1) As Double, s(1) As Double
        ReDim varExpl(1)
        For d = 0 To 1
            Dim v(n - 1) As Double
            For j = 0 To n - 1
                ' The start vector is 1..n rather than constant. Every row of b sums to zero after
                ' centring, so a constant vector would give w = 0 and a division by zero.
                v(j) = 1 + j
            Next
            Dim lambda = 0.0
            ' There is a fixed number of iterations with no convergence test; the dominant
            ' eigenvector of the symmetric, positive semidefinite b is reached long before the
            ' end.
            For it = 1 To 5000
                Dim w(n - 1) As Double
                For j = 0 To n - 1
                    For k = 0 To n - 1
                        w(j) += b(j, k) * v(k)
                    Next
                Next
                ' Once v has unit length, the norm of b·v tends to the largest remaining
                ' eigenvalue of b.
                lambda = Math.Sqrt(w.Sum(Function(q) q * q))
                For j = 0 To n - 1
                    v(j) = w(j) / lambda
                Next
            Next
            ' The singular value of the centred ratings is the square root of the eigenvalue of
            ' C'C.
            s(d) = Math.Sqrt(lambda)
            varExpl(d) = lambda / total
            For j = 0 To n - 1
                coords(j, d) = v(j) * s(d)
                For k = 0 To n - 1
                    ' Deflation removes the found component, lambda·v·v', so the second pass
                    ' converges to the next eigenvector.
                    b(j, k) -= lambda * v(j) * v(k)
                Next
            Next
        Next
        For j = 0 To n - 1
            ' After this step the first dimension holds the plain unit-vector entries, and the
            ' second is scaled by s(1) / s(0).
            coords(j, 0) /= s(0)
            coords(j, 1) /= s(0)
        Next
        Return coords
    End Function

    <Fact>
    Public Sub CreateTemplateBuildsThePositioningTemplate()
        Dim ws = MakeTemplate(4, 3, 3, "rbMapBoth")
        Assert.Equal("Perceptual Data", ws.Range("B2").Value)
        Assert.Equal("Attributes / Brands", ws.Range("B4").Value)
        ' With four brands, brand 4 falls in column C + 3 = F, attribute 3 on row 4 + 3, and
        ' respondent 3 on row 12 + 3.
        Assert.Equal("Enter brand 4 here", ws.Range("F4").Value)
        Assert.Equal("Enter attribute 3 here", ws.Range("B7").Value)
        Assert.Equal("Respondents / Brands", ws.Range("B12").Value)
        Assert.Equal("Respondent 3", ws.Range("B15").Value)
        ws.Range("D4").Value = "Beta"
        ' The preference header follows the brand name typed in the perceptual header.
        Assert.Equal("Beta", ws.Range("D12").Text)
        Dim hidden = CType(_app.ActiveWorkbook.Worksheets("pos_me_hidden"), Worksheet)
        ' The hidden sheet keeps the template's ranges for 4 brands and 3 attributes, which is one
        ' column narrower than PerceptualRange.
        Assert.Equal("'Positioning Template'!$B$4:$F$7", hidden.Range("B2").Value)
        Assert.Equal("'Positioning Template'!$B$12:$F$15", hidden.Range("B3").Value)
        ' The "rbMapBoth" choice is stored as the map type "prefvector".
        Assert.Equal("prefvector", hidden.Cells.Find("Map Type").Offset(0, 1).Value)
    End Sub

    <Fact>
    Public Sub RunAnalysisDrawsThePerceptualMapOfTheSvd()
        ' On a perceptual-only template a single range prompt is answered, whatever the number of
        ' respondents.
        Dim ws = MakeTemplate(5, 3, 2, "rbMapPerceptual")
        TypeRatings(ws)
        RunAnalysis(Nothing, {PerceptualRange})

        Dim wb = _app.ActiveWorkbook
        Dim data = CType(wb.Worksheets("Positioning Chart Data"), Worksheet)
        Assert.Equal("perceptual", data.Range("F6").Value)
        Dim varExpl As Double() = Nothing
        Dim expected = SvdMap(Ratings, varExpl)
        For d = 0 To 1
            ' a singular vector's sign is free: compare up to one sign per dimension
            Dim sign = Math.Sign(Num(data.Cells(1, 2 + d).Value) * expected(0, d))
            For j = 0 To 4
                ' Chart data rows 1..5 hold each brand's name in column A with x in column B and y
                ' in column C.
                Assert.Equal(Brands(j), data.Cells(j + 1, 1).Value)
                Assert.Equal(expected(j, d), sign * Num(data.Cells(j + 1, 2 + d).Value), 4)
            Next
        Next
        ' Alpha and Gamma, rated alike, share their point
        Assert.Equal(Num(data.Range("B1").Value), Num(data.Range("B3").Value), 6)
        ' Identical rating columns give identical rows of V, hence the same point.
        Assert.Equal(Num(data.Range("C1").Value), Num(data.Range("C3").Value), 6)

        Dim diag = CType(wb.Worksheets("Positioning Diagnostics"), Worksheet)
        Assert.Equal(varExpl(0), Num(diag.Range("C5").Value), 4)
        Assert.Equal(varExpl(1), Num(diag.Range("D5").Value), 4)
        Dim map = CType(wb.Charts(1), Chart)
        ' The chart has five brand series followed by three attribute series, so series 6 is the
        ' first attribute.
        Assert.Equal(5 + 3, map.SeriesCollection.Count)
        Assert.Equal("Alpha", map.SeriesCollection(1).Name)
        Assert.Equal("Quality", map.SeriesCollection(6).Name)
        Assert.Equal(varExpl(0), Num(CType(wb.Charts("Var"), Chart).SeriesCollection(1).Values(1)), 4)
        Assert.NotNull(wb.Charts("CumulVar"))
    End Sub

    <Fact>
    Public Sub RunAnalysisFitsPreferenceVectorsInTheJointMap()
        JointTemplate()
        RunAnalysis(Nothing, {PerceptualRange, PreferenceRange})
        Dim data = CType(_app.ActiveWorkbook.Worksheets("Positioning Chart Data"), Worksheet)
        Assert.Equal("pref-vector", data.Range("F6").Value)
        ' each respondent's vector points to the brand he prefers most rather than the least
        For r = 0 To 3
            ' With three attributes, respondent r's vector sits on rows 13, 15, 17 and 19, with
            ' components in columns L and M.
            Dim row = 5 + 2 * 3 + 2 * (r + 1)
            Dim ip = Function(j As Integer) Num(data.Cells(j + 1, 2).Value) * Num(data.Cells(row, 12).Value) + Num(data.Cells(j + 1, 3).Value) * Num(data.Cells(row, 13).Value)
            Dim resp = r
            Dim prefs = Enumerable.Range(0, 5).Select(Function(j) Preferences(resp, j)).ToList()
            ' For respondent 0, {9,2,8,1,5}, Alpha must score above Delta.
            Assert.True(ip(prefs.IndexOf(prefs.Max())) > ip(prefs.IndexOf(prefs.Min())))
        Next
        Dim diag = CType(_app.ActiveWorkbook.Worksheets("Positioning Diagnostics"), Worksheet)
        Assert.NotNull(diag.Cells.Find("Diagnostics for Preference Map (Metric Vector Model)"))
    End Sub

    <Fact>
    Public Sub RunAnalysisPlacesIdealPointsNearPreferredBrands()
        JointTemplate()
        RunAnalysis(Sub(f) UiDriver.Find(Of RadioButton)(f, "rbPrefTypeIdeal").Checked = True, {PerceptualRange, PreferenceRange})
        Dim data = CType(_app.ActiveWorkbook.Worksheets("Positioning Chart Data"), Worksheet)
        Assert.Equal("pref-ideal", data.Range("F6").Value)
        For r = 0 To 3
            ' The ideal points sit on rows 12..15, one per respondent, in columns B and C.
            Dim row = 5 + 2 * 3 + r + 1
            Dim dist = Function(j As Integer) Math.Sqrt((Num(data.Cells(j + 1, 2).Value) - Num(data.Cells(row, 2).Value)) ^ 2 + (Num(data.Cells(j + 1, 3).Value) - Num(data.Cells(row, 3).Value)) ^ 2)
            Dim resp = r
            Dim prefs = Enumerable.Range(0, 5).Select(Function(j) Preferences(resp, j)).ToList()
            ' For respondent 2, {4,2,4,3,9}, Epsilon must lie nearer than Beta.
            Assert.True(dist(prefs.IndexOf(prefs.Max())) < dist(prefs.IndexOf(prefs.Min())))
        Next
        Dim diag = CType(_app.ActiveWorkbook.Worksheets("Positioning Diagnostics"), Worksheet)
        Assert.NotNull(diag.Cells.Find("Ideal Point Diagnostics"))
    End Sub

    ' Pixel position of a map point, the inverse of the chart handler's conversion (96 dpi, zoom 100).
    Private Shared Function Pixel(ByVal chart As Chart, ByVal x As Double, ByVal y As Double) As System.Drawing.Point
        Dim ax = CType(chart.Axes(XlAxisType.xlCategory), Axis), ay = CType(chart.Axes(XlAxisType.xlValue), Axis)
        Dim pointsPerPixel = 72.0 / 96.0
        ' The axis fraction is scaled to the inner plot width and offset by the plot and
        ' chart-area lefts, in points. Dividing by 0.75 gives pixels, so 72 points become 96
        ' pixels.
        Dim px = ((x - Num(ax.MinimumScale)) / (Num(ax.MaximumScale) - Num(ax.MinimumScale)) * Num(chart.PlotArea.InsideWidth) + Num(chart.PlotArea.InsideLeft) + Num(chart.ChartArea.Left)) / pointsPerPixel
        ' The fraction is flipped because screen y grows downward while the value axis grows
        ' upward.
        Dim py = ((1 - (y - Num(ay.MinimumScale)) / (Num(ay.MaximumScale) - Num(ay.MinimumScale))) * Num(chart.PlotArea.InsideHeight) + Num(chart.PlotArea.InsideTop) + Num(chart.ChartArea.Top)) / pointsPerPixel
        Return New System.Drawing.Point(CInt(Math.Round(px)), CInt(Math.Round(py)))
    End Function

    Private Shared Function MarketText(ByVal chart As Chart) As String
        For i = 1 To chart.Shapes.Count
            If chart.Shapes.Item(i).Name = "mktText" Then Return CStr(chart.Shapes.Item(i).TextFrame.Characters.Text)
        Next
        ' Nothing is returned when the chart has no shape named "mktText".
        Return Nothing
    End Function

    <Fact>
    Public Sub ShiftClickPlacesTheNewProductAndRecomputesTheShare()
        JointTemplate()
        RunAnalysis(Nothing, {PerceptualRange, PreferenceRange})
        Dim wb = _app.ActiveWorkbook
        Dim data = CType(wb.Worksheets("Positioning Chart Data"), Worksheet)
        Dim map = CType(wb.Charts(1), Chart)
        map.Activate()
        ' first-choice share of brand b placed at (bx, by): respondents whose vector gives it the
        ' largest inner product
        Dim share = Function(b As Integer, bx As Double, by As Double) As Double
                        Dim count = 0
                        For r = 1 To 4
                            ' For r from 1 to 4 this gives rows 13..19, as in the vector test;
                            ' brands are indexed 1..5 here, matching the chart-data rows.
                            Dim row = 5 + 6 + 2 * r
                            Dim ip = Function(j As Integer) If(j = b, bx, Num(data.Cells(j, 2).Value)) * Num(data.Cells(row, 12).Value) + If(j = b, by, Num(data.Cells(j, 3).Value)) * Num(data.Cells(row, 13).Value)
                            ' A tie counts for b because of >=, and the share is a multiple of
                            ' 0.25, so 0.5 formats as "50.00%".
                            If Enumerable.Range(1, 5).All(Function(j) ip(b) >= ip(j)) Then count += 1
                        Next
                        Return count / 4
                    End Function

        ' shift-click on Delta (series 5) selects it
        Dim dx = Num(data.Range("B4").Value), dy = Num(data.Range("C4").Value)
        Dim p = Pixel(map, dx, dy)
        ' These are Excel chart MouseDown arguments: button 1 is the left button and shift mask 1
        ' means Shift is held.
        map.RaiseMouseDown(1, 1, p.X, p.Y)
        ' G3 records the selected brand's position, 4 for Delta. The new product starts as a copy
        ' of it at the same coordinates.
        Assert.Equal(4.0, Num(data.Range("G3").Value))
        Assert.Equal("New Delta", data.Range("J1").Value)
        Assert.Equal(dx, Num(data.Range("K1").Value), 6)
        Assert.Equal(dy, Num(data.Range("L1").Value), 6)
        Assert.Equal("Market Share = " & Format(share(4, dx, dy), "0.00%"), MarketText(map))

        ' shift-click elsewhere moves the new product there and recomputes the share
        p = Pixel(map, 0.6, 0.3)
        map.RaiseMouseDown(1, 1, p.X, p.Y)
        Dim nx = Num(data.Range("G1").Value), ny = Num(data.Range("H1").Value)
        ' One decimal of precision absorbs the rounding of the point to whole pixels.
        Assert.Equal(0.6, nx, 1)
        Assert.Equal(0.3, ny, 1)
        Assert.Equal("Market Share = " & Format(share(4, nx, ny), "0.00%"), MarketText(map))
    End Sub

    <Fact>
    Public Sub ShiftCtrlClickAddsAChart()
        JointTemplate()
        RunAnalysis(Nothing, {PerceptualRange, PreferenceRange})
        Dim wb = _app.ActiveWorkbook
        Dim map = CType(wb.Charts(1), Chart)
        Dim data = CType(wb.Worksheets("Positioning Chart Data"), Worksheet)
        Dim before = wb.Charts.Count
        map.Activate()
        ' shift-click on Delta selects it, then shift-ctrl-click opens the chart options
        Dim p = Pixel(map, Num(data.Range("B4").Value), Num(data.Range("C4").Value))
        map.RaiseMouseDown(1, 1, p.X, p.Y)
        Using ui As New UiDriver()
            ui.Answer(Of ME4XL.frmPositioningView)(Sub(f) UiDriver.Find(Of Button)(f, "btnAddChart").PerformClick())
            ' Shift mask 3 means Shift and Ctrl together, which opens the view form queued above.
            map.RaiseMouseDown(1, 3, 10, 10)
            Assert.Equal(0, ui.Pending)
        End Using
        Assert.Equal(before + 1, wb.Charts.Count)
        Dim added = CType(_app.ActiveChart, Chart)
        ' The added chart carries the five brand and three attribute series plus two more.
        Assert.Equal(1 + 5 + 3 + 1, added.SeriesCollection.Count)
        Assert.Equal(MarketText(map), MarketText(added))
    End Sub

    <Fact>
    Public Sub RunAnalysisRejectsPerceptualDataWithOneBrand()
        Dim ws = MakeTemplate(5, 3, 2, "rbMapPerceptual")
        TypeRatings(ws)
        ' B4:C7 covers only the label column and one brand column, and exactly one message box is
        ' expected.
        Dim messages = RunAnalysis(Nothing, {"'Positioning Template'!$B$4:$C$7"}, 1)
        Assert.Contains("At least two brands are required.", messages(0))
        ' The run stops before creating the chart data sheet, so looking it up by name throws.
        Assert.Throws(Of System.Runtime.InteropServices.COMException)(Function() _app.ActiveWorkbook.Worksheets("Positioning Chart Data"))
    End Sub
End Class
