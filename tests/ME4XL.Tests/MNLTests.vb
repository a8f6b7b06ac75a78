Imports System.Windows.Forms
Imports Excel = Microsoft.Office.Interop.Excel

' Customer Choice (multinomial logit): Create Template along both of its paths and Run Analysis,
' started through Connect's menu handlers as the host's buttons start them; the dialogs and range
' prompts are answered as a user would.
Public Class MNLTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new class instance for each test, so queued answers and recorded messages
    ''' never carry over between tests.
    ''' </summary>
    Private ReadOnly _ui As New UiDriver()
    Private ReadOnly _host As AddInHost
    Private ReadOnly _app As Excel.Application

    ' Starts the add-in as the host does, the tutorial reminder turned off.
    Public Sub New()
        ' Set before AddInHost starts the add-in, so the setting is in place at its start.
        AddInHost.TutorialReminders("all")
        _host = New AddInHost(_ui)
        ' The host's Excel Application; templates and results are read from its active workbook.
        _app = _host.App
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _ui.Dispose()
    End Sub

    ' Create Template without the assistant: respondents x cases x alternatives rows, variables columns.
    Private Function SimpleTemplate(ByVal respondents As Integer, ByVal cases As Integer, ByVal alternatives As Integer, ByVal variables As Integer) As Excel.Worksheet
        ' Both answers are queued before the click. rd_No takes the path without the assistant,
        ' and the second form receives the four counts.
        _ui.Answer(Of ME4XL.frmMNLTemplateMain)(Sub(f)
                                                   UiDriver.Find(Of RadioButton)(f, "rd_No").Checked = True
                                                   UiDriver.Find(Of Button)(f, "cmd_OK").PerformClick()
                                               End Sub)
        _ui.Answer(Of ME4XL.frmMNLSimpleTemplate)(Sub(f)
                                                     ' NumericUpDown.Value is a Decimal that the Integer
                                                     ' arguments widen to. A value outside the control's
                                                     ' Minimum and Maximum throws
                                                     ' ArgumentOutOfRangeException.
                                                     UiDriver.Find(Of NumericUpDown)(f, "num_Respondents").Value = respondents
                                                     UiDriver.Find(Of NumericUpDown)(f, "num_Cases").Value = cases
                                                     UiDriver.Find(Of NumericUpDown)(f, "num_Alternatives").Value = alternatives
                                                     UiDriver.Find(Of NumericUpDown)(f, "num_Variables").Value = variables
                                                     UiDriver.Find(Of Button)(f, "cmd_OK").PerformClick()
                                                 End Sub)
        ' Connect's handler for the template button opens the two forms in turn, and each is taken
        ' by its answer above.
        _host.Click("MNLTmplCommandBarButton_Click")
        ' The sheet is looked up by name in the workbook that is active after the click; if that
        ' sheet is absent, this throws.
        Return DirectCast(_app.ActiveWorkbook.Worksheets("Customer Choice Template"), Excel.Worksheet)
    End Function

    ' Run Analysis on the selected range with the given number of latent segments at most, and
    ' the last case of each respondent held out if asked; the given number of message boxes is
    ' answered with OK.
    Private Sub RunAnalysis(ByVal segments As Integer, ByVal address As String, ByVal messages As Integer, Optional ByVal lastCaseHeldOut As Boolean = False)
        _ui.Answer(Of ME4XL.frmMNLAnalysis)(Sub(f)
                                               UiDriver.Find(Of NumericUpDown)(f, "numLatentSegMax").Value = segments
                                               If lastCaseHeldOut Then
                                                   UiDriver.Find(Of CheckBox)(f, "chk_MoreCases").Checked = True
                                                   UiDriver.Find(Of CheckBox)(f, "chk_HoldOutSample").Checked = True
                                                   UiDriver.Find(Of RadioButton)(f, "rd_LastCase").Checked = True
                                               End If
                                               UiDriver.Find(Of Button)(f, "cmd_Next").PerformClick()
                                           End Sub)
        _ui.AnswerNamed("RangeInputDialog", Sub(f)
                                               UiDriver.Find(Of TextBox)(f, "txtAddress").Text = address
                                               UiDriver.Find(Of Button)(f, "btnOK").PerformClick()
                                           End Sub)
        For i = 1 To messages
            _ui.AnswerMessage("OK")
        Next
        _host.Click("MNLRunCommandBarButton_Click")
    End Sub

    <Fact>
    Public Sub AssistantBuildsTheTemplateWithTheListedAlternatives()
        _ui.Answer(Of ME4XL.frmMNLTemplateMain)(Sub(f)
                                                   UiDriver.Find(Of RadioButton)(f, "rd_Yes").Checked = True
                                                   UiDriver.Find(Of Button)(f, "cmd_OK").PerformClick()
                                               End Sub)
        ' One callback drives the interactive form across its pages: counts and Next, then
        ' multiple sets with three alternatives added one at a time, then Next to finish.
        _ui.Answer(Of ME4XL.frmMNLInteractiveTemplate)(Sub(f)
                                                          UiDriver.Find(Of NumericUpDown)(f, "num_Respondents").Value = 3
                                                          UiDriver.Find(Of NumericUpDown)(f, "num_Cases").Value = 2
                                                          UiDriver.Find(Of NumericUpDown)(f, "num_Variables").Value = 2
                                                          UiDriver.Find(Of Button)(f, "cmd_Next").PerformClick()
                                                          UiDriver.Find(Of RadioButton)(f, "rd_MultipleSet").Checked = True
                                                          For Each alt In {"Car", "Bus", "Train"}
                                                              UiDriver.Find(Of TextBox)(f, "txt_NewAlt").Text = alt
                                                              UiDriver.Find(Of Button)(f, "cmd_Add").PerformClick()
                                                          Next
                                                          UiDriver.Find(Of Button)(f, "cmd_Next").PerformClick()
                                                      End Sub)
        _host.Click("MNLTmplCommandBarButton_Click")
        ' No answer is left over and no message is shown, so the assistant path finishes silently.
        Assert.Equal(0, _ui.Pending)
        Assert.Empty(_ui.Messages)
        Dim ws = DirectCast(_app.ActiveWorkbook.Worksheets("Customer Choice Template"), Excel.Worksheet)
        Assert.Equal("Choice Data", ws.Range("B2").Value)
        ' Row 4 holds the headers from column B. With the assistant, a Cases column precedes
        ' Alternatives, and one label follows for each of the 2 variables.
        Assert.Equal({"Observations / Choice data", "Cases", "Alternatives", "Choice (0/1)", "Enter variable label 1 here", "Enter variable label 2 here"},
                     Enumerable.Range(2, 6).Select(Function(c) CStr(ws.Cells(4, c).Value)).ToArray())
        ' 3 respondents x 2 cases x 3 alternatives: rows 5 to 22, the labels repeated by formulas
        Assert.Equal({"Car", "Bus", "Train", "Car", "Bus", "Train"}, Enumerable.Range(5, 6).Select(Function(r) CStr(ws.Cells(r, 4).Text)).ToArray())
        ' The last alternative row is 5 + 3·2·3 − 1 = 22, and it holds Train, the third
        ' alternative.
        Assert.Equal("Train", ws.Range("D22").Text)
        ' Respondent 3 fills rows 17 to 22 and its second case starts at row 20, so the Cases
        ' column there reads 2.
        Assert.Equal("2", ws.Range("C20").Text)
        ' B17 is respondent 3's first row: 5 + 2·6 = 17.
        Assert.Equal("Enter id 3 here", ws.Range("B17").Value)
        Dim hidden = DirectCast(_app.ActiveWorkbook.Worksheets("me_mnl_hidden"), Excel.Worksheet)
        ' Columns B to G are 4 fixed columns plus 2 variables. The hidden sheet keeps each
        ' setting's value one cell to the right of its label.
        Assert.Contains("$B$4:$G$22", CStr(hidden.Cells.Find("Choice Cell Range").Offset(0, 1).Value))
        Assert.Equal("3", CStr(hidden.Cells.Find("Number of alternatives").Offset(0, 1).Value))
    End Sub

    <Fact>
    Public Sub SimpleFormBuildsTheTemplate()
        ' 4 respondents × 1 case × 2 alternatives gives 8 data rows, 5 to 12, and 3 variable
        ' columns.
        Dim ws = SimpleTemplate(4, 1, 2, 3)
        Assert.Equal(0, _ui.Pending)
        Assert.Empty(_ui.Messages)
        ' With a single case there is no Cases column, so Alternatives is column C and Choice is
        ' column D.
        Assert.Equal({"Observations / Choice data", "Alternatives", "Choice (0/1)", "Enter variable label 1 here"},
                     Enumerable.Range(2, 4).Select(Function(c) CStr(ws.Cells(4, c).Value)).ToArray())
        Assert.Equal("Enter alternative 2 here", ws.Range("C6").Value)
        ' C11 is the first alternative of respondent 4: 5 + 3·2 = 11.
        Assert.Equal("Enter alternative 1 here", ws.Range("C11").Text)
        Assert.Equal("Enter id 4 here", ws.Range("B11").Value)
        Assert.Equal("Enter choice here", ws.Range("D5").Value)
        Dim hidden = DirectCast(_app.ActiveWorkbook.Worksheets("me_mnl_hidden"), Excel.Worksheet)
        ' B to G are 3 fixed columns plus 3 variables, and the range runs from the header row 4 to
        ' the last data row 12.
        Assert.Contains("$B$4:$G$12", CStr(hidden.Cells.Find("Choice Cell Range").Offset(0, 1).Value))
    End Sub

    ''' <summary>
    ''' 12 × 4 × 3 = 144 data rows, rows 5 to 148.
    ''' </summary>
    Private Const nResp As Integer = 12, nCases As Integer = 4, nAlts As Integer = 3

    ' 12 respondents, 4 cases of 3 alternatives (rows 5 to 148): the best Quality is chosen, but in
    ' every third case the second best; Price takes no part.
    Private Sub ChoiceData()
        ' With more than one case the template has a Cases column, so here D holds the
        ' alternatives, E the choice, and F and G the two variables.
        Dim ws = SimpleTemplate(nResp, nCases, nAlts, 2)
        ws.Range("F4").Value = "Quality"
        ws.Range("G4").Value = "Price"
        For a = 0 To nAlts - 1
            ' Only rows 5 to 7, the first case, get names, Brand A to Brand C from ChrW(65 + a).
            ws.Cells(5 + a, 4).Value = "Brand " & ChrW(65 + a)
        Next
        For r = 0 To nResp - 1
            ' A respondent's name goes on its first row, once every 4·3 = 12 rows, so Customer 2
            ' is in row 17.
            ws.Cells(5 + r * nCases * nAlts, 2).Value = "Customer " & (r + 1)
            For c = 0 To nCases - 1
                Dim q(nAlts - 1) As Integer
                For a = 0 To nAlts - 1
                    ' Quality runs from 1 to 5. For r = 0 and c = 0 it gives 1, 4 and 2 for
                    ' alternatives 0, 1 and 2.
                    q(a) = (r * 7 + c * 5 + a * 3) Mod 5 + 1
                Next
                ' Alternatives are ordered best quality first, and OrderByDescending is stable, so
                ' ties keep the lower index first. For qualities 1, 4, 2 the order is 1, 2, 0.
                Dim order = Enumerable.Range(0, nAlts).OrderByDescending(Function(a) q(a)).ToArray()
                ' A case index r·nCases + c that is a multiple of 3 marks every third case, where
                ' the second best is chosen. For r = 0 and c = 0 that is alternative 2, whose
                ' quality is 2.
                Dim chosen = If((r * nCases + c) Mod 3 = 0, order(1), order(0))
                For a = 0 To nAlts - 1
                    ' Rows run by respondent, then case, then alternative; r = 1, c = 0, a = 0
                    ' gives 5 + 4·3 = 17.
                    Dim row = 5 + (r * nCases + c) * nAlts + a
                    ws.Cells(row, 5).Value = If(a = chosen, 1, 0)
                    ws.Cells(row, 6).Value = q(a)
                    ' Price takes values 1 to 4 from a formula that has no bearing on the choice.
                    ws.Cells(row, 7).Value = (r * 3 + c * 2 + a * 5 + r * c) Mod 4 + 1
                Next
            Next
        Next
    End Sub

    <Fact>
    Public Sub RunAnalysisEstimatesTheLatentClassLogit()
        ChoiceData()
        ' Kept so that the results can be shown to land in a new workbook.
        Dim template = _app.ActiveWorkbook
        ' two segments at most: the note on small segments comes first
        RunAnalysis(2, "'Customer Choice Template'!$B$4:$G$148", 1)
        Dim wb = _app.ActiveWorkbook
        Assert.NotSame(template, wb)

        ' In Segment 1, column B names each variable, with its coefficient one column to the right
        ' and its standard error two columns to the right.
        Dim seg = DirectCast(wb.Worksheets("Segment 1"), Excel.Worksheet)
        Dim quality = seg.Range("B5")
        Assert.Equal("Quality", quality.Value)
        ' Quality drives every choice, so its coefficient should exceed its standard error.
        Assert.True(CDbl(quality.Offset(0, 1).Value) > CDbl(quality.Offset(0, 2).Value), "coefficient larger than its standard error")
        Assert.True(CDbl(quality.Offset(0, 2).Value) > 0)
        Assert.Equal("Baseline", seg.Range("B9").Value)

        Dim est = DirectCast(wb.Worksheets("Estimation"), Excel.Worksheet)
        Assert.Equal("Brand A probability", est.Range("C4").Value)
        ' There is one row per case, 12 × 4 = 48 rows from row 5. The three alternative
        ' probabilities in C to E must add up to 1 to 9 decimal places.
        For i = 0 To nResp * nCases - 1
            Dim sum = CDbl(est.Cells(5 + i, 3).Value) + CDbl(est.Cells(5 + i, 4).Value) + CDbl(est.Cells(5 + i, 5).Value)
            Assert.Equal(1.0, sum, 9)
        Next

        Dim diag = DirectCast(wb.Worksheets("Diagnosis"), Excel.Worksheet)
        Dim lc = diag.Cells.Find("Latent Class Diagnostics")
        Assert.NotNull(lc)
        ' The diagnostics headers are two rows below the title, one per column to its right, and
        ' the rows for Segment 1 and Segment 2 follow them.
        Assert.Equal({"AIC", "BIC", "CAIC", "Suggested", "Retained"}, Enumerable.Range(1, 5).Select(Function(k) CStr(lc.Offset(2, k).Value)).ToArray())
        For k = 1 To 2
            Assert.Equal("Segment " & k, lc.Offset(2 + k, 0).Value)
            ' BIC's penalty k·ln n exceeds AIC's 2k once n is above e², about 7.4; every count
            ' here (12 respondents, 48 cases) is above that.
            Assert.True(CDbl(lc.Offset(2 + k, 2).Value) > CDbl(lc.Offset(2 + k, 1).Value), "BIC above AIC")
        Next
        ' The Retained mark falls on Segment 2, the largest number of segments asked for.
        Assert.Equal("*", lc.Offset(4, 5).Value)
        ' Exactly one of the two segment rows is marked as Suggested.
        Assert.Equal(1, Enumerable.Range(3, 2).Count(Function(k) CStr(lc.Offset(k, 4).Value) = "*"))
    End Sub

    ' With the last case of each respondent held out, a respondent's segment memberships are
    ' those of that one case, and add up to 1.
    <Fact>
    Public Sub HeldOutLastCaseMembershipsAddUpToOne()
        ChoiceData()
        ' rd_LastCase is chosen with both hold-out boxes checked, and again one message is
        ' answered.
        RunAnalysis(2, "'Customer Choice Template'!$B$4:$G$148", 1, True)
        Dim members = DirectCast(_app.ActiveWorkbook.Worksheets("Segment Membership"), Excel.Worksheet)
        ' Segment Membership has one row per respondent from row 5: the name in B, and the
        ' probabilities of segments 1 and 2 in C and D.
        Assert.Equal("Segment 2 probability", members.Range("D4").Value)
        For r = 0 To nResp - 1
            Assert.Equal("Customer " & (r + 1), members.Cells(5 + r, 2).Value)
            Assert.Equal(1.0, CDbl(members.Cells(5 + r, 3).Value) + CDbl(members.Cells(5 + r, 4).Value), 9)
        Next
    End Sub

    ' The last of four observations chose none of the three alternatives: like any such
    ' observation, it gets the "No Choice" dummy alternative.
    <Fact>
    Public Sub ALastObservationWithoutAChoiceGetsTheNoChoiceDummy()
        ' With one case there is no Cases column: rows 5 to 16 hold 4 respondents of 3
        ' alternatives each, D is the choice and E is Price.
        Dim ws = SimpleTemplate(4, 1, 3, 1)
        ws.Range("E4").Value = "Price"
        For row = 5 To 16
            ' Row 5 is respondent 1's first alternative, row 9 respondent 2's second and row 13
            ' respondent 3's third, while respondent 4's rows 14 to 16 stay all 0.
            ws.Cells(row, 4).Value = If(row = 5 OrElse row = 9 OrElse row = 13, 1, 0)
            ' row Mod 4 gives prices 1, 2, 3, 0 repeating.
            ws.Cells(row, 5).Value = row Mod 4
        Next
        ' No message box is expected, so a missing choice alone is no error.
        RunAnalysis(1, "'Customer Choice Template'!$B$4:$E$16", 0)
        Assert.Equal(0, _ui.Pending)
        Dim est = DirectCast(_app.ActiveWorkbook.Worksheets("Estimation"), Excel.Worksheet)
        ' After the three alternative probabilities in C to E, a fourth column is added for the
        ' dummy.
        Assert.Equal("Dummy (No Choice) probability", est.Range("F4").Value)
    End Sub

    <Fact>
    Public Sub TwoChoicesInOneCaseAreRefused()
        Dim ws = SimpleTemplate(3, 1, 3, 1)
        ws.Range("E4").Value = "Price"
        For row = 5 To 13
            ' Respondent 2 fills rows 8 to 10, and rows 9 and 10 are both chosen, so one case has
            ' two choices.
            ws.Cells(row, 4).Value = If(row = 5 OrElse row = 9 OrElse row = 10 OrElse row = 13, 1, 0)
            ws.Cells(row, 5).Value = row Mod 4
        Next
        Dim template = _app.ActiveWorkbook
        ' One message is expected, the refusal.
        RunAnalysis(1, "'Customer Choice Template'!$B$4:$E$13", 1)
        Assert.Equal(0, _ui.Pending)
        Assert.Contains("More than one alternative selected for one observation", _ui.Messages.Single())
        ' The refusal comes before any result workbook is made, so the template's workbook stays
        ' active.
        Assert.Same(template, _app.ActiveWorkbook)
    End Sub
End Class
