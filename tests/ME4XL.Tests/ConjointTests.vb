' Runs the conjoint jobs in sequence through their Click handlers: study design, data collection
' with ratings computed from Likes, part worth estimation, the analysis template, and market
' simulations. Each helper queues a dialog's answers on the UiDriver before raising the matching
' handler. SavedRange accepts the ranges an earlier job stored, so the jobs have to run in this
' order within one AddInHost. Cell and Num read the first sheet of the active workbook, which
' after a successful job holds that job's output. One test drives StudyDesign directly, without
' dialogs.
Imports System.Windows.Forms
Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>
''' The five conjoint jobs, each raised through its Click handler in Connect as the menu does
''' (all but the study design are behind the licence check, so their Click is raised directly).
''' Each job's inputs are built by the jobs before it, with the user's entries typed into cells.
''' </summary>
Public Class ConjointTests

    ''' <summary>
    ''' Each UI test builds its host here, after TutorialReminders("all") is called.
    ''' </summary>
    Private Shared Function Host(ByVal ui As UiDriver) As AddInHost
        AddInHost.TutorialReminders("all")
        Return New AddInHost(ui)
    End Function

    ' Types an address into the range prompt (Application.InputBox Type 8).
    Private Shared Sub Range(ByVal ui As UiDriver, ByVal address As String)
        ui.AnswerNamed("RangeInputDialog", Sub(f)
                                               UiDriver.Find(Of TextBox)(f, "txtAddress").Text = address
                                               UiDriver.Find(Of Button)(f, "btnOK").PerformClick()
                                           End Sub)
    End Sub

    ' Accepts the range the prompt offers (the one the job saved in its hidden sheet).
    Private Shared Sub SavedRange(ByVal ui As UiDriver)
        ui.AnswerNamed("RangeInputDialog", Sub(f) UiDriver.Find(Of Button)(f, "btnOK").PerformClick())
    End Sub

    ''' <summary>
    ''' Cell and Num follow whichever workbook the last job left active. Num's CDbl reads an empty
    ''' cell as 0 and throws on text.
    ''' </summary>
    Private Shared Function Cell(ByVal app As Excel.Application, ByVal address As String) As String
        Return CStr(CType(app.ActiveWorkbook.Sheets(1), Excel.Worksheet).Range(address).Value)
    End Function

    Private Shared Function Num(ByVal app As Excel.Application, ByVal address As String) As Double
        Return CDbl(CType(app.ActiveWorkbook.Sheets(1), Excel.Worksheet).Range(address).Value)
    End Function

    ' A study typed into a new workbook from B5 on, an attribute and its levels in each row: by
    ' default Price and Brand with three levels, Size with two (B5:E7).
    Private Shared Sub TypedDesign(ByVal app As Excel.Application, ByVal rows As String()())
        ' Workbooks.Add makes the new workbook active, so the data collection prompt that follows
        ' works on it. Entry (r, c) goes to row 5 + r, column 2 + c.
        Dim ws As Excel.Worksheet = app.Workbooks.Add().Sheets(1)
        For r = 0 To rows.Length - 1
            For c = 0 To rows(r).Length - 1
                ws.Cells(5 + r, 2 + c).Value = rows(r)(c)
            Next
        Next
    End Sub

    ' Create Data Collection Template on the typed design: ratings or self-explicated.
    Private Shared Sub DataCollection(ByVal ui As UiDriver, ByVal h As AddInHost, ByVal method As String, ByVal respondents As Integer,
                                      Optional ByVal design As String()() = Nothing, Optional ByVal address As String = "B5:E7")
        ' The default Size row ends with an empty string, which is Size's blank level. A custom
        ' design needs a matching address, as in the 4 x 2 x 4 test with B5:F7.
        TypedDesign(h.App, If(design, {({"Price", "$10", "$20", "$30"}), ({"Brand", "Alpha", "Beta", "Gamma"}), ({"Size", "Small", "Large", ""})}))
        ' Button7 accepts the options, and the range answer is queued after it.
        ui.Answer(Of ConjointLib.frmGenDataCollTmpl)(Sub(f)
                                                       UiDriver.Find(Of RadioButton)(f, method).Checked = True
                                                       UiDriver.Find(Of NumericUpDown)(f, "numerNumResp").Value = respondents
                                                       UiDriver.Find(Of Button)(f, "Button7").PerformClick()
                                                   End Sub)
        Range(ui, address)
        h.Click("conjDataCollectTmplButton_Click")
    End Sub

    ' Each respondent's value of each level; a respondent rates a bundle by the sum of its levels'.
    Private Shared ReadOnly Likes As Dictionary(Of String, Double)() = {
        New Dictionary(Of String, Double) From {{"$10", 40}, {"$20", 20}, {"$30", 0}, {"Alpha", 0}, {"Beta", 10}, {"Gamma", 30}, {"Small", 0}, {"Large", 30}},
        New Dictionary(Of String, Double) From {{"$10", 10}, {"$20", 5}, {"$30", 0}, {"Alpha", 50}, {"Beta", 20}, {"Gamma", 0}, {"Small", 20}, {"Large", 0}},
        New Dictionary(Of String, Double) From {{"$10", 30}, {"$20", 25}, {"$30", 0}, {"Alpha", 10}, {"Beta", 40}, {"Gamma", 0}, {"Small", 0}, {"Large", 20}}}

    ' The ratings template with the ratings typed in (bundles in rows 13-15, ratings from row 21).
    Private Shared Sub RatedTemplate(ByVal ui As UiDriver, ByVal h As AddInHost)
        ' Uses one respondent per entry of Likes. The bundles are read back from the sheet rather
        ' than assumed.
        DataCollection(ui, h, "rbRatings", Likes.Length)
        Dim ws As Excel.Worksheet = h.App.ActiveWorkbook.Sheets(1)
        Dim col = 3
        ' Bundle columns start at C and stop at the first empty header in row 12. Each bundle's
        ' levels are in rows 13 to 15, and respondent r's rating goes in row 21 + r. Every level
        ' cell must be a key in Likes, or the lookup throws. For example, respondent 1 rates ($10,
        ' Gamma, Large) as 40 + 30 + 30 = 100.
        While CStr(ws.Cells(12, col).Value) <> ""
            For r = 0 To Likes.Length - 1
                Dim c = col, likesR = Likes(r)
                ws.Cells(21 + r, col).Value = Enumerable.Range(13, 3).Sum(Function(row) likesR(CStr(ws.Cells(row, c).Value)))
            Next
            col += 1
        End While
    End Sub

    ''' <summary>
    ''' Picks the method, then accepts `ranges` stored prompts: three for ratings and two for
    ''' self-explicated in these tests. When message is True, it also queues an answer for a message
    ''' box.
    ''' </summary>
    Private Shared Sub EstimatePartWorths(ByVal ui As UiDriver, ByVal h As AddInHost, ByVal method As String, ByVal ranges As Integer, Optional ByVal message As Boolean = False)
        ui.Answer(Of ConjointLib.frmEstPrefPW)(Sub(f)
                                                 UiDriver.Find(Of RadioButton)(f, method).Checked = True
                                                 UiDriver.Find(Of Button)(f, "Button7").PerformClick()
                                             End Sub)
        For i = 1 To ranges
            SavedRange(ui)
        Next
        If message Then ui.AnswerMessage()
        h.Click("conjEstPrefPartWorthsButton_Click")
    End Sub

    ' Adds profiles in the profile dialog (label, then the 0-based level of each attribute) and goes on.
    Private Shared Sub Profiles(ByVal ui As UiDriver, ByVal ParamArray rows As Object()())
        ' Each row fills the label box and then one ComboBox per attribute before Add, with the
        ' index set one past the level. {"Dear Gamma", 2, 2, 1} sets indexes 3, 3 and 2, which
        ' read back as $30, Gamma and Large. btnNext then closes the page.
        ui.Answer(Of ConjointLib.frmBaseEditProfiles)(Sub(f)
                                                        For Each row In rows
                                                            UiDriver.Find(Of TextBox)(f, "tbProdLabel").Text = CStr(row(0))
                                                            For a = 1 To row.Length - 1
                                                                UiDriver.Find(Of ComboBox)(f, "ComboBox" & a).SelectedIndex = CInt(row(a)) + 1
                                                            Next
                                                            UiDriver.Find(Of Button)(f, "btnAddToList").PerformClick()
                                                        Next
                                                        UiDriver.Find(Of Button)(f, "btnNext").PerformClick()
                                                    End Sub)
    End Sub

    ' Create Analysis Template on the part worths: three existing products, one new.
    Private Shared Sub AnalysisTemplate(ByVal ui As UiDriver, ByVal h As AddInHost, Optional ByVal revenue As Boolean = False)
        ' After two stored ranges, the profile dialog is answered twice: first with the three
        ' existing products, then with the new one.
        ui.Answer(Of ConjointLib.frmGenAnalysisTmplOpts)(Sub(f)
                                                           UiDriver.Find(Of CheckBox)(f, "chkAlphaRule").Checked = True
                                                           UiDriver.Find(Of CheckBox)(f, "chkRevenuePotentials").Checked = revenue
                                                           UiDriver.Find(Of CheckBox)(f, "chkNewProductProfiles").Checked = True
                                                           UiDriver.Find(Of Button)(f, "Button7").PerformClick()
                                                       End Sub)
        SavedRange(ui)
        SavedRange(ui)
        Profiles(ui, New Object() {"Cheap Alpha", 0, 0, 0}, New Object() {"Dear Gamma", 2, 2, 1}, New Object() {"Mid Beta", 1, 1, 0})
        Profiles(ui, New Object() {"New Beta", 0, 1, 1})
        h.Click("conjGenAnalysisTmplButton_Click")
    End Sub

    <Fact>
    Public Sub StudyDesignAssistantWritesTheDesignSheet()
        Using ui As New UiDriver()
            Dim h = Host(ui)
            ' The wizard is answered page by page in order: start, the attributes page, one levels
            ' page per attribute in the order added, and then the finish choice.
            ui.Answer(Of ConjointLib.frmGenStudyDesignTmplWizStart)(Sub(f)
                                                                      UiDriver.Find(Of RadioButton)(f, "rbUseWizard").Checked = True
                                                                      UiDriver.Find(Of Button)(f, "Button1").PerformClick()
                                                                  End Sub)
            ' page queues one answer for the next genStudyDesignTmplWizMain page: it adds each
            ' item, then presses Next.
            Dim page = Sub(items As String())
                           ui.Answer(Of ConjointLib.genStudyDesignTmplWizMain)(Sub(f)
                                                                                 For Each s In items
                                                                                     UiDriver.Find(Of TextBox)(f, "tbEnterText").Text = s
                                                                                     UiDriver.Find(Of Button)(f, "btnAddToList").PerformClick()
                                                                                 Next
                                                                                 UiDriver.Find(Of Button)(f, "btnNext").PerformClick()
                                                                             End Sub)
                       End Sub
            ' Price is typed with a forced Decreasing preference ordering before it is added.
            ui.Answer(Of ConjointLib.genStudyDesignTmplWizMain)(Sub(f)
                                                                  UiDriver.Find(Of TextBox)(f, "tbEnterText").Text = "Price"
                                                                  UiDriver.Find(Of CheckBox)(f, "cbForceOrdering").Checked = True
                                                                  UiDriver.Find(Of ComboBox)(f, "cbOrdering").SelectedItem = "Decreasing"
                                                                  UiDriver.Find(Of Button)(f, "btnAddToList").PerformClick()
                                                                  For Each s In {"Brand", "Size"}
                                                                      UiDriver.Find(Of TextBox)(f, "tbEnterText").Text = s
                                                                      UiDriver.Find(Of Button)(f, "btnAddToList").PerformClick()
                                                                  Next
                                                                  UiDriver.Find(Of Button)(f, "btnNext").PerformClick()
                                                              End Sub)
            page({"$10", "$20", "$30"})
            page({"Alpha", "Beta"})
            page({"Small", "Large"})
            ui.Answer(Of ConjointLib.frmAskGenDataColl)(Sub(f)
                                                          UiDriver.Find(Of RadioButton)(f, "rbJustFinish").Checked = True
                                                          UiDriver.Find(Of Button)(f, "btnNext").PerformClick()
                                                      End Sub)
            h.Click("conjStudyDesignTmplButton_Click")
            Assert.Equal(0, ui.Pending)
            Dim app = h.App
            Assert.Equal("Conjoint Template", CType(app.ActiveWorkbook.Sheets(1), Excel.Worksheet).Name)
            ' Rows follow the order the attributes were added, each level in the next column from
            ' C. Brand got only two levels.
            Assert.Equal({"Price", "$10", "$20", "$30"}, {"B5", "C5", "D5", "E5"}.Select(Function(a) Cell(app, a)))
            Assert.Equal({"Size", "Small", "Large"}, {"B7", "C7", "D7"}.Select(Function(a) Cell(app, a)))
            ' The ordering column follows the last level column, one row per attribute.
            Assert.Equal({"Level 1", "Level 3", "Ordering"}, {"C4", "E4", "F4"}.Select(Function(a) Cell(app, a)))
            Assert.Equal({"Decreasing", "Unordered"}, {"F5", "F6"}.Select(Function(a) Cell(app, a)))
        End Using
    End Sub

    ' A blank level closes its own attribute's list, which stays with that attribute when the
    ' study design's attributes are moved or deleted.
    <Fact>
    Public Sub ABlankLevelStaysWithItsAttributeWhenAttributesMoveOrGo()
        ' AttributeDown(0) makes Brand index 0. Brand still takes Alpha, while Price, closed by
        ' its blank level, refuses $10.
        Dim moved As New ConjointLib.StudyDesign()
        moved.AddAttribute("Price", 0) : moved.AddAttribute("Brand", 0)
        moved.AddLevel(0, "")
        moved.AttributeDown(0)
        Assert.True(moved.AddLevel(0, "Alpha"))
        Assert.False(moved.AddLevel(1, "$10"))
        ' After Price is deleted, Brand at index 0 still accepts levels, so the blank did not pass
        ' to it.
        Dim deleted As New ConjointLib.StudyDesign()
        deleted.AddAttribute("Price", 0) : deleted.AddAttribute("Brand", 0)
        deleted.AddLevel(0, "")
        deleted.AttributeDelete(0)
        Assert.True(deleted.AddLevel(0, "Alpha"))
    End Sub

    <Fact>
    Public Sub DataCollectionWritesAMainEffectsDesignOfBundles()
        Using ui As New UiDriver()
            Dim h = Host(ui)
            DataCollection(ui, h, "rbRatings", 3)
            Assert.Equal(0, ui.Pending)
            Dim app = h.App
            Dim ws As Excel.Worksheet = app.ActiveWorkbook.Sheets(1)
            ' Reads bundle columns from C until the first blank header in row 12 (at most 30
            ' columns), each as its three levels. The upper bound of 18 checked below is the full
            ' factorial, 3 x 3 x 2.
            Dim bundles = Enumerable.Range(3, 30).TakeWhile(Function(c) CStr(ws.Cells(12, c).Value) <> "") _
                          .Select(Function(c) Enumerable.Range(13, 3).Select(Function(r) CStr(ws.Cells(r, c).Value)).ToArray()).ToList()
            ' Enough profiles to estimate 1 + (3-1) + (3-1) + (2-1) part worths, each level shown,
            ' and the two three-level attributes crossed evenly (orthogonal).
            Assert.InRange(bundles.Count, 6, 18)
            For Each lvl In {"$10", "$20", "$30", "Alpha", "Beta", "Gamma", "Small", "Large"}
                Assert.Contains(bundles, Function(b) b.Contains(lvl))
            Next
            ' Nine distinct Price/Brand pairs, all with the same count, means every pairing of the
            ' two three-level attributes appears equally often.
            Dim pairs = bundles.GroupBy(Function(b) b(0) & "/" & b(1)).Select(Function(g) g.Count()).ToList()
            Assert.Equal(9, pairs.Count)
            Assert.Equal(1, pairs.Distinct().Count())
            ' Three respondents take rows 21 to 23.
            Assert.Equal({"Respondent 1", "Respondent 3"}, {"B21", "B23"}.Select(Function(a) Cell(app, a)))
        End Using
    End Sub

    ' A design of 4 x 2 x 4 levels needs 25 bundles: the ranges saved for the next jobs reach
    ' past column Z, to AA.
    <Fact>
    Public Sub BundlesPastColumnZAreSavedWithTwoLetterColumns()
        Using ui As New UiDriver()
            Dim h = Host(ui)
            ' Brand's two blanks close its list after two levels, and the four level columns need
            ' B5:F7.
            DataCollection(ui, h, "rbRatings", 4, {({"Price", "$10", "$20", "$30", "$40"}), ({"Brand", "Alpha", "Beta", "", ""}), ({"Size", "S", "M", "L", "XL"})}, "B5:F7")
            Assert.Equal(0, ui.Pending)
            Dim hidden As Excel.Worksheet = h.App.ActiveWorkbook.Worksheets("me_conjoint_hidden")
            Dim bundles = CStr(hidden.Cells.Find("bundles").Offset(0, 1).Value)
            ' Row 12 is the bundle header and rows 13 to 15 the three attributes. Ratings take
            ' header row 20 plus four respondents in rows 21 to 24. B is column 2 and AA is 27, so
            ' the range has 27 - 2 + 1 = 26 columns.
            Assert.Equal("$B$12:$AA$15", bundles)
            Assert.Equal("$B$20:$AA$24", CStr(hidden.Cells.Find("ratings").Offset(0, 1).Value))
            ' The host reads the address back: a label column and the 25 bundles.
            Assert.Equal(26, CType(h.App.ActiveWorkbook.Sheets(1), Excel.Worksheet).Range(bundles).Columns.Count)
        End Using
    End Sub

    <Fact>
    Public Sub PartWorthsFollowTheRatings()
        Using ui As New UiDriver()
            Dim h = Host(ui)
            RatedTemplate(ui, h)
            ' Accepts three stored ranges for the ratings method.
            EstimatePartWorths(ui, h, "rbRatings", 3)
            Assert.Equal(0, ui.Pending)
            Dim app = h.App
            Assert.Equal("Part Worths", CType(app.ActiveWorkbook.Sheets(1), Excel.Worksheet).Name)
            Dim levels = {"$10", "$20", "$30", "Alpha", "Beta", "Gamma", "Small", "Large"}
            For r = 0 To Likes.Length - 1
                ' The ratings are exact sums, so the fit returns the values, scaled so the best
                ' levels of the three attributes add to 100.
                Dim likesR = Likes(r)
                ' total adds each attribute's best level. The expected value 100 * like / total is
                ' valid only because each attribute's worst level is 0 in every entry of Likes.
                ' For respondent 2, total is 10 + 50 + 20 = 80, so $10 becomes 100 * 10 / 80 =
                ' 12.5.
                Dim total = {levels.Take(3), levels.Skip(3).Take(3), levels.Skip(6)}.Sum(Function(g) g.Max(Function(l) likesR(l)))
                For c = 0 To levels.Length - 1
                    ' Row 12 lists the eight levels from column C, and respondent r's part worths
                    ' are in row 13 + r.
                    Assert.Equal(levels(c), CStr(CType(app.ActiveWorkbook.Sheets(1), Excel.Worksheet).Cells(12, 3 + c).Value))
                    Assert.Equal(100 * likesR(levels(c)) / total, CDbl(CType(app.ActiveWorkbook.Sheets(1), Excel.Worksheet).Cells(13 + r, 3 + c).Value), 3)
                Next
            Next
        End Using
    End Sub

    <Fact>
    Public Sub AnalysisTemplateListsTheProductProfiles()
        Using ui As New UiDriver()
            Dim h = Host(ui)
            RatedTemplate(ui, h)
            EstimatePartWorths(ui, h, "rbRatings", 3)
            AnalysisTemplate(ui, h)
            Assert.Equal(0, ui.Pending)
            Dim app = h.App
            Assert.Equal("Conjoint Analysis Template", CType(app.ActiveWorkbook.Sheets(1), Excel.Worksheet).Name)
            ' C13 is respondent 1's $10 part worth: 100 * 40 / 100 = 40.
            Assert.Equal(40.0, Num(app, "C13"))
            ' The existing products take columns C to E from row 20, label first, with Market
            ' Share in row 24. The new product starts at row 29.
            Assert.Equal({"Cheap Alpha", "Dear Gamma", "Mid Beta"}, {"C20", "D20", "E20"}.Select(Function(a) Cell(app, a)))
            ' Dear Gamma's levels 2, 2, 1 read back as $30, Gamma, Large.
            Assert.Equal({"$30", "Gamma", "Large"}, {"D21", "D22", "D23"}.Select(Function(a) Cell(app, a)))
            Assert.Equal("Market Share", Cell(app, "B24"))
            Assert.Equal({"New Beta", "$10", "Beta", "Large"}, {"C29", "C30", "C31", "C32"}.Select(Function(a) Cell(app, a)))
        End Using
    End Sub

    <Fact>
    Public Sub RunAnalysisSharesFollowThePartWorthsUnderEachRule()
        Using ui As New UiDriver()
            Dim h = Host(ui)
            RatedTemplate(ui, h)
            EstimatePartWorths(ui, h, "rbRatings", 3)
            AnalysisTemplate(ui, h)
            Dim app = h.App
            Dim template = app.ActiveWorkbook
            ' The actual shares, in percent, go in row 24 under the three existing products. miss
            ' divides them by 100.
            Dim actual = {50.0, 20.0, 30.0}
            For i = 0 To 2
                CType(template.Sheets(1), Excel.Worksheet).Cells(24, 3 + i).Value = actual(i)
            Next
            ' Utilities from the part worths in the template: Price C..E, Brand F..H, Size I..J.
            Dim products = {({0, 0, 0}), ({2, 2, 1}), ({1, 1, 0}), ({0, 1, 1})}
            ' Respondent r's part worths are in row 13 + r, and attribute a's levels start at
            ' column 3 plus 0, 3 or 6. For Dear Gamma {2, 2, 1}, that sums columns E ($30), H
            ' (Gamma) and J (Large).
            Dim util = Function(r As Integer, p As Integer) Enumerable.Range(0, 3).Sum(Function(a) CDbl(CType(template.Sheets(1), Excel.Worksheet).Cells(13 + r, 3 + {0, 3, 6}(a) + products(p)(a)).Value))
            ' Applies the rule to each respondent's utilities for the listed products, adds the
            ' three share vectors element by element, and divides by 3 to get the average share.
            Dim expected = Function(rule As Func(Of Double(), Double()), prods As Integer()) Enumerable.Range(0, 3) _
                               .Select(Function(r) rule(prods.Select(Function(p) util(r, p)).ToArray())) _
                               .Aggregate(Function(x, y) x.Zip(y, Function(a, b) a + b).ToArray()).Select(Function(s) s / 3).ToArray()
            ' First choice gives 1 to the top utility and 0 to the rest. Logit subtracts the
            ' largest utility before Exp, which leaves the ratios unchanged and keeps every
            ' exponent at 0 or below.
            Dim first As Func(Of Double(), Double()) = Function(u) u.Select(Function(x) If(x = u.Max(), 1.0, 0.0)).ToArray()
            Dim share As Func(Of Double(), Double()) = Function(u) u.Select(Function(x) x / u.Sum()).ToArray()
            Dim logit As Func(Of Double(), Double()) = Function(u) u.Select(Function(x) Math.Exp(x - u.Max()) / u.Sum(Function(y) Math.Exp(y - u.Max()))).ToArray()
            Dim results As New Dictionary(Of String, Double()())
            For Each rule In {"rbFirstChoice", "rbShareOfPref", "rbLogit", "rbAlphaRule"}
                ' The simulation is read from the active workbook after each run, so the template
                ' is activated again before the next rule's prompts.
                template.Activate()
                ui.Answer(Of ConjointLib.frmAnalysisOpts)(Sub(f)
                                                            UiDriver.Find(Of RadioButton)(f, "rbWithNewProds").Checked = True
                                                            UiDriver.Find(Of RadioButton)(f, rule).Checked = True
                                                            UiDriver.Find(Of CheckBox)(f, "chkMarketShares").Checked = True
                                                            UiDriver.Find(Of Button)(f, "Button7").PerformClick()
                                                        End Sub)
                ' The alpha rule's market shares (the fourth prompt) are selected without their label.
                For i = 1 To 5
                    ' Accepts all five prompts as stored, except under the alpha rule, where the
                    ' fourth is given C24:E24: the actual shares without the label in B24.
                    If rule = "rbAlphaRule" And i = 4 Then Range(ui, "C24:E24") Else SavedRange(ui)
                Next
                h.Click("conjRunAnalysisButton_Click")
                Assert.Equal(0, ui.Pending)
                Assert.Equal("Market Share Simulations", Cell(app, "B10"))
                ' Row 14: the existing products alone; row 15: with the new product (in column F).
                Dim predicted = {"C14", "D14", "E14"}.Select(Function(a) Num(app, a)).ToArray()
                Dim withNew = {"C15", "D15", "E15", "F15"}.Select(Function(a) Num(app, a)).ToArray()
                Assert.Equal(1.0, predicted.Sum(), 6)
                Assert.Equal(1.0, withNew.Sum(), 6)
                results(rule) = {predicted, withNew}
            Next
            ' Both sides are rounded to four places before the sequences are compared.
            Dim same = Sub(e As Double(), a As Double()) Assert.Equal(e.Select(Function(x) Math.Round(x, 4)), a.Select(Function(x) Math.Round(x, 4)))
            same(expected(first, {0, 1, 2}), results("rbFirstChoice")(0))
            same(expected(first, {0, 1, 2, 3}), results("rbFirstChoice")(1))
            same(expected(share, {0, 1, 2}), results("rbShareOfPref")(0))
            same(expected(share, {0, 1, 2, 3}), results("rbShareOfPref")(1))
            ' Logit is checked only with the new product included.
            same(expected(logit, {0, 1, 2, 3}), results("rbLogit")(1))
            ' The alpha rule is fitted to the actual shares, so it comes closer to them than the
            ' share of utility (alpha = 1) does.
            Dim miss = Function(p As Double()) p.Select(Function(x, i) (x - actual(i) / 100) ^ 2).Sum()
            ' miss is the squared distance from the actual shares as fractions (0.5, 0.2, 0.3).
            Assert.True(miss(results("rbAlphaRule")(0)) < miss(results("rbShareOfPref")(0)))
        End Using
    End Sub

    <Fact>
    Public Sub RevenuePotentialsTypedIntoTheTemplateReachTheSimulation()
        Using ui As New UiDriver()
            Dim h = Host(ui)
            RatedTemplate(ui, h)
            EstimatePartWorths(ui, h, "rbRatings", 3)
            AnalysisTemplate(ui, h, True)
            Dim ws As Excel.Worksheet = h.App.ActiveWorkbook.Sheets(1)
            ' Below the revenue title: three note rows, the level header, three attribute rows and two
            ' blank rows, then the part worths.
            Assert.Equal(CInt(ws.Cells.Find("Revenue Potentials").Row) + 10, CInt(ws.Cells.Find("Respondents' Preference Partworths").Row))
            ' Within rows 1 to 40 and columns A to L, each cell whose text starts with "Enter
            ' incremental revenue" gets 5.
            For r = 1 To 40
                For c = 1 To 12
                    If CStr(ws.Cells(r, c).Value) Like "Enter incremental revenue*" Then ws.Cells(r, c).Value = 5
                Next
            Next
            ui.Answer(Of ConjointLib.frmAnalysisOpts)(Sub(f)
                                                        UiDriver.Find(Of RadioButton)(f, "rbWithNewProds").Checked = True
                                                        UiDriver.Find(Of RadioButton)(f, "rbShareOfPref").Checked = True
                                                        ' Turns revenue on and market shares off.
                                                        UiDriver.Find(Of CheckBox)(f, "chkIncrRev").Checked = True
                                                        UiDriver.Find(Of CheckBox)(f, "chkMarketShares").Checked = False
                                                        UiDriver.Find(Of Button)(f, "Button7").PerformClick()
                                                    End Sub)
            ' Design, revenue potentials, part worths, existing products, new products.
            For i = 1 To 5
                SavedRange(ui)
            Next
            h.Click("conjRunAnalysisButton_Click")
            Assert.Equal(0, ui.Pending)
            Assert.Empty(ui.Messages)
            ' With revenue on, the title in B10 names revenue too.
            Assert.Equal("Market Share and Revenue Simulations", Cell(h.App, "B10"))
        End Using
    End Sub

    <Fact>
    Public Sub ImportancesThatDoNotAddTo100GetTheirMessage()
        Using ui As New UiDriver()
            Dim h = Host(ui)
            ' Builds a self-explicated template for one respondent, whose entries go in row 15.
            DataCollection(ui, h, "rbSelfExplicated", 1)
            Dim ws As Excel.Worksheet = h.App.ActiveWorkbook.Sheets(1)
            ' Level ranks (C..J), then importances (K..M) of 50 + 30 + 10 points.
            Dim entries = {1, 2, 3, 3, 1, 2, 2, 1, 50, 30, 10}
            ' Eight level ranks for the eight levels, then importances that sum to 90 instead of
            ' 100.
            For c = 0 To entries.Length - 1
                ws.Cells(15, 3 + c).Value = entries(c)
            Next
            ' Accepts two stored ranges, then answers the message box.
            EstimatePartWorths(ui, h, "rbSelfExplicated", 2, True)
            Assert.Equal(0, ui.Pending)
            ' The message puts the row label "Respondent 1" after the word Respondent.
            Assert.Contains("Attributes for Respondent Respondent 1 do not add to 100", ui.Messages.Single())
            ' The first sheet is still the template rather than a Part Worths sheet.
            Assert.Equal("Conjoint Template", CType(h.App.ActiveWorkbook.Sheets(1), Excel.Worksheet).Name)
        End Using
    End Sub

End Class
