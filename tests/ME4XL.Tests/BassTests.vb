Imports System.Windows.Forms
Imports Excel = Microsoft.Office.Interop.Excel

' The four Bass forecasting jobs, called as Connect's handlers call them (New BassAnalysis, then the
' job with the host's Application), their dialogs and range prompts answered as a user would.
Public Class BassTests

    ' Closed-form cumulated adoptions of the Bass model after t periods, from 0 before period 1.
    Private Shared Function BassCumulated(ByVal m As Double, ByVal p As Double, ByVal q As Double, ByVal t As Integer) As Double
        ' Cumulated adoptions follow m(1 - e)/(1 + (q/p)e) with e = exp(-(p+q)t), so p must be
        ' nonzero. At t = 0, e is 1 and the result is 0. For m = 1000, p = 0.03, q = 0.38, t = 1:
        ' e ≈ 0.6637, which gives 1000 × 0.3363 / 9.406 ≈ 35.76.
        Dim e = Math.Exp(-(p + q) * t)
        Return m * (1 - e) / (1 + q / p * e)
    End Function

    ' Builds a standard-model template through Create Template and returns its workbook.
    Private Shared Function NewTemplate(ByVal app As Excel.Application, ByVal ui As UiDriver, ByVal pastPeriods As Integer, ByVal scenarios As Integer) As Excel.Workbook
        ' The answer is queued before CreateTemplate opens the form. Clearing chkGenBassModel
        ' picks the standard model. The past-period count is set only when past periods are asked
        ' for; with 0, chkPastPeriods is simply left unchecked.
        ui.Answer(Of ME4XL.frmBASSSimpleTemplate)(Sub(f)
                                                    UiDriver.Find(Of CheckBox)(f, "chkGenBassModel").Checked = False
                                                    UiDriver.Find(Of CheckBox)(f, "chkPastPeriods").Checked = pastPeriods > 0
                                                    If pastPeriods > 0 Then UiDriver.Find(Of NumericUpDown)(f, "num_PastPeriods").Value = pastPeriods
                                                    UiDriver.Find(Of NumericUpDown)(f, "num_ForecastScenarios").Value = scenarios
                                                    UiDriver.Find(Of Button)(f, "cmdOK").PerformClick()
                                                End Sub)
        ' CreateTemplate takes the host as Object, hence CObj. The new template is left as the
        ' active workbook, which is what this helper returns.
        Dim bass As New ME4XL.BassAnalysis()
        bass.CreateTemplate(CObj(app))
        Return app.ActiveWorkbook
    End Function

    ' Answers the next range prompt with the address it offers.
    Private Shared Sub AnswerRange(ByVal ui As UiDriver)
        ' The prompt is matched by window name rather than form type. Pressing OK accepts whatever
        ' address the prompt already offers.
        ui.AnswerNamed("RangeInputDialog", Sub(f)
                                               UiDriver.Find(Of Button)(f, "btnOK").PerformClick()
                                               ' A reference the host refuses keeps the prompt open: cancel it so the job ends.
                                               If UiDriver.Find(Of Label)(f, "lblError").Text <> "" Then UiDriver.Find(Of Button)(f, "btnCancel").PerformClick()
                                           End Sub)
    End Sub

    ''' <summary>
    ''' Worksheets returns Object, so each lookup by name is cast to a Worksheet here.
    ''' </summary>
    Private Shared Function Sheet(ByVal wb As Excel.Workbook, ByVal name As String) As Excel.Worksheet
        Return DirectCast(wb.Worksheets(name), Excel.Worksheet)
    End Function

    <Fact>
    Public Sub CreateTemplateBuildsTheBassTemplateAndSavesItsRanges()
        Dim app As New Excel.Application()
        Using ui As New UiDriver()
            ' Six past periods and two scenarios give the ranges asserted below: scenarios in
            ' columns C:D from row 10, and past data in rows 19 to 24, which is six rows. Pending
            ' = 0 shows the form's queued answer was used.
            Dim wb = NewTemplate(app, ui, 6, 2)
            Assert.Equal(0, ui.Pending)
            Dim ws = Sheet(wb, "BASS Template")
            Assert.Equal("Total Market Potential", ws.Range("B3").Value)
            Assert.Equal(1.0, CDbl(ws.Range("C3").Value))
            Assert.Equal("Market Growth Rate", ws.Range("B5").Value)
            Assert.Equal("=$C$3", ws.Range("D11").Formula)
            Assert.Equal("Cumulated Adoptions", ws.Range("D18").Value)
            ' Each past row's cumulated figure is the previous row's total plus that row's
            ' adoptions.
            Assert.Equal("=D23+C24", ws.Range("D24").Formula)
            Dim hidden = Sheet(wb, "me_bass_hidden")
            Assert.Equal(Excel.XlSheetVisibility.xlSheetHidden, CType(hidden.Visible, Excel.XlSheetVisibility))
            ' The hidden sheet keeps each saved range's address in the cell to the right of its
            ' label. Contains only checks that the address appears in that text.
            Assert.Contains("$C$3:$C$5", CStr(hidden.Cells.Find("Bass Parameters Cell Range").Offset(0, 1).Value))
            Assert.Contains("$C$10:$D$13", CStr(hidden.Cells.Find("Forecasting Scenario Cell Range").Offset(0, 1).Value))
            Assert.Contains("$C$19:$D$24", CStr(hidden.Cells.Find("Bass Past Data Cell Range").Offset(0, 1).Value))
        End Using
    End Sub

    <Fact>
    Public Sub AnalogyWritesTheChosenProductsPAndQIntoTheFirstFreeScenario()
        Dim app As New Excel.Application()
        Using ui As New UiDriver()
            ' With no past periods and scenario C already filled with the user's own guess, column
            ' D is the first free scenario. So the chosen product's name, p and q must land there.
            Dim wb = NewTemplate(app, ui, 0, 2)
            Dim ws = Sheet(wb, "BASS Template")
            ws.Range("C3").Value = 5000
            ws.Range("C10").Value = "Own guess"
            ws.Range("C12").Value = 0.02
            ws.Range("C13").Value = 0.3
            ui.Answer(Of ME4XL.frmBASSEstimateAnalogy)(Sub(f)
                                                         Dim lst = UiDriver.Find(Of ListBox)(f, "lstProducts")
                                                         lst.SelectedItem = "Steam Irons"
                                                         UiDriver.Find(Of Button)(f, "btnOK").PerformClick()
                                                     End Sub)
            ' The analogy job asks for one range, answered with its default.
            AnswerRange(ui)
            Dim bass As New ME4XL.BassAnalysis()
            bass.RunAnalogy(app)
            Assert.Equal(0, ui.Pending)
            Assert.Equal("Own guess", ws.Range("C10").Value)
            Assert.Equal("Steam Irons", ws.Range("D10").Value)
            ' D11 takes the market potential typed in C3, through the template's =$C$3 link.
            Assert.Equal(5000.0, CDbl(ws.Range("D11").Value))
            ' The third argument rounds both values to 6 decimals before comparing.
            Assert.Equal(0.0286, CDbl(ws.Range("D12").Value), 6)
            Assert.Equal(0.3279, CDbl(ws.Range("D13").Value), 6)
        End Using
    End Sub

    <Fact>
    Public Sub PastDataFitRecoversPAndQAndBuildsTheDiagnosticWorkbook()
        Dim app As New Excel.Application()
        Using ui As New UiDriver()
            Dim wb = NewTemplate(app, ui, 8, 2)
            Dim ws = Sheet(wb, "BASS Template")
            ws.Range("C3").Value = 1000
            ' Each past period's adoptions are the difference of consecutive cumulated values,
            ' written to C19 through C26. For period 1 that is about 35.76, so a correct fit
            ' should give back p = 0.03 and q = 0.38 to 3 decimals.
            For t = 1 To 8
                ws.Range("C18").Offset(t, 0).Value = BassCumulated(1000, 0.03, 0.38, t) - BassCumulated(1000, 0.03, 0.38, t - 1)
            Next
            ui.Answer(Of ME4XL.frmBASSEstimatedPastData)(Sub(f)
                                                           UiDriver.Find(Of CheckBox)(f, "chkGeneralizedBassModel").Checked = False
                                                           ' Ticking the diagnostic box is what makes the job
                                                           ' open a second workbook, checked below.
                                                           UiDriver.Find(Of CheckBox)(f, "chkDignosticWb").Checked = True
                                                           UiDriver.Find(Of Button)(f, "btnNext").PerformClick()
                                                       End Sub)
            ' The fit asks for three ranges in turn; each answer is queued in the order the
            ' prompts appear.
            AnswerRange(ui)
            AnswerRange(ui)
            AnswerRange(ui)
            Dim bass As New ME4XL.BassAnalysis()
            bass.RunEstimatedPastData(app)
            Assert.Equal(0, ui.Pending)
            Assert.Equal("Estimated From Past Data", ws.Range("C10").Value)
            Assert.Equal(0.03, CDbl(ws.Range("C12").Value), 3)
            Assert.Equal(0.38, CDbl(ws.Range("C13").Value), 3)
            ' The diagnostic workbook becomes the active one, so it must differ from the
            ' template's workbook. Its sheets are compared by name and in order.
            Dim diag = app.ActiveWorkbook
            Assert.NotSame(wb, diag)
            Dim d = Sheet(diag, "Bass Diagnostic")
            Assert.NotNull(d.Cells.Find("Cumulated Adoptions (Model)"))
            Assert.Equal(New String() {"Bass Diagnostic", "Adoptions Per Period", "Cumulated Adoptions"}, diag.Sheets.Cast(Of Object).Select(Function(s) CStr(s.Name)).ToArray())
        End Using
    End Sub

    ' A non-numeric adoption goes to the missing-values dialog; cancelling it ends the fit with
    ' nothing written.
    <Fact>
    Public Sub PastDataFitSendsANonNumericCellToTheMissingValuesDialog()
        Dim app As New Excel.Application()
        Using ui As New UiDriver()
            Dim wb = NewTemplate(app, ui, 6, 2)
            Dim ws = Sheet(wb, "BASS Template")
            ws.Range("C3").Value = 1000
            ' C19 is the first past period, so exactly one row is incomplete. The other five rows
            ' hold 200 to 240.
            ws.Range("C19").Value = "n/a"
            For r = 20 To 24 : ws.Range("C" & r).Value = 10 * r : Next
            ui.Answer(Of ME4XL.frmBASSEstimatedPastData)(Sub(f)
                                                           UiDriver.Find(Of CheckBox)(f, "chkGeneralizedBassModel").Checked = False
                                                           UiDriver.Find(Of Button)(f, "btnNext").PerformClick()
                                                       End Sub)
            ' Two range prompts come before the missing-values dialog in this run; Pending = 0
            ' below confirms no queued answer was left unused.
            AnswerRange(ui)
            AnswerRange(ui)
            ' The label text is captured inside the callback and read only after the job has
            ' returned.
            Dim shown As String = Nothing
            ui.Answer(Of ME4XL.frmDataScreeningSelectTask)(Sub(f)
                                                             shown = UiDriver.Find(Of Label)(f, "Label1").Text
                                                             UiDriver.Find(Of Button)(f, "cmdCancel").PerformClick()
                                                         End Sub)
            Dim bass As New ME4XL.BassAnalysis()
            bass.RunEstimatedPastData(app)
            Assert.Equal(0, ui.Pending)
            Assert.Contains("incomplete (1 rows affected)", shown)
            ' The p cell of the first scenario stays empty, and no new workbook becomes active,
            ' since the fit ended at the cancel.
            Assert.Null(ws.Range("C12").Value)
            Assert.Same(wb, app.ActiveWorkbook)
        End Using
    End Sub

    <Fact>
    Public Sub RunAnalysisForecastsEachScenarioByTheBassModel()
        Dim app As New Excel.Application()
        Using ui As New UiDriver()
            ' With no past periods, the two scenarios fill C and D completely. Their p and q
            ' values are typed straight into rows 12 and 13.
            Dim wb = NewTemplate(app, ui, 0, 2)
            Dim ws = Sheet(wb, "BASS Template")
            ws.Range("C3").Value = 1000
            ws.Range("C10").Value = "Slow"
            ws.Range("C12").Value = 0.01
            ws.Range("C13").Value = 0.3
            ws.Range("D10").Value = "Fast"
            ws.Range("D12").Value = 0.03
            ws.Range("D13").Value = 0.38
            ui.Answer(Of ME4XL.frmBASSAnalysis)(Sub(f)
                                                  UiDriver.Find(Of CheckBox)(f, "chkGenBASSModel").Checked = False
                                                  ' Ten forecast periods plus period 0 give rows 8 to
                                                  ' 18 on the result sheet.
                                                  UiDriver.Find(Of NumericUpDown)(f, "numForecastPeriods").Value = 10
                                                  UiDriver.Find(Of Button)(f, "cmdNext").PerformClick()
                                              End Sub)
            AnswerRange(ui)
            AnswerRange(ui)
            Dim bass As New ME4XL.BassAnalysis()
            ' The job asks for two ranges, both queued above with their defaults.
            bass.RunAnalysis(app, False)
            Assert.Equal(0, ui.Pending)
            Dim fc = Sheet(app.ActiveWorkbook, "Bass Forecasting")
            ' Period t sits in row 8 + t; the scenarios in columns C and D.
            Assert.Equal("Slow", fc.Range("C4").Value)
            Assert.Equal("Fast", fc.Range("D4").Value)
            ' Row 8 (t = 0) must hold 0. For Fast at t = 1 the expected value is about 35.76,
            ' matched to 6 decimals.
            For t = 0 To 10
                Assert.Equal(BassCumulated(1000, 0.01, 0.3, t), CDbl(fc.Range("C8").Offset(t, 0).Value), 6)
                Assert.Equal(BassCumulated(1000, 0.03, 0.38, t), CDbl(fc.Range("D8").Offset(t, 0).Value), 6)
            Next
            ' Column E in the last period row holds 1000, the market potential typed into C3.
            Assert.Equal(1000.0, CDbl(fc.Range("E18").Value))
        End Using
    End Sub

End Class
