Imports System.Windows.Forms
Imports Excel = Microsoft.Office.Interop.Excel

' Pricing: Create Template and Run Analysis, raised through Connect's handlers on the loaded
' add-in (Run Analysis behind the licence check), their dialogs and range prompts answered as a
' user would.
Public Class PricingTests

    ' Types the prices in row 12 and each respondent's answers (scale 1..5) below them.
    Private Shared Sub TypeAnswers(ByVal ws As Excel.Worksheet, ByVal prices As Double(), ByVal answers As Integer(,))
        For p = 0 To prices.Length - 1
            ws.Cells(12, 3 + p).Value = prices(p)
            For r = 0 To answers.GetUpperBound(0)
                ws.Cells(13 + r, 3 + p).Value = answers(r, p)
            Next
        Next
    End Sub

    ' Runs the analysis on the template's saved ranges; returns the optimal price (the yellow
    ' column of Model Predictions).
    Private Shared Function RunAnalysis(ByVal host As AddInHost, ByVal ui As UiDriver, ByVal source As Excel.Workbook, ByVal prices As Integer) As Double
        source.Activate()
        ui.Answer(Of ME4XL.frmPricingAnalysis)(Sub(f) UiDriver.Find(Of Button)(f, "btnNext").PerformClick())
        For Each address In {"'Pricing Template'!$C$5:$G$6", "'Pricing Template'!$B$12:$G$16"}
            ui.AnswerNamed("RangeInputDialog", Sub(f)
                                                   UiDriver.Find(Of TextBox)(f, "txtAddress").Text = address
                                                   UiDriver.Find(Of Button)(f, "btnOK").PerformClick()
                                               End Sub)
        Next
        host.Click("priceRunCommandBarButton_Click")
        Assert.Equal(0, ui.Pending)
        Dim ws = DirectCast(host.App.ActiveWorkbook.Worksheets("Pricing Analysis"), Excel.Worksheet)
        ' The fitted curve passes near the averaged answers at every tested price.
        For p = 0 To prices - 1
            Assert.InRange(CDbl(ws.Cells(13, 3 + p).Value) - CDbl(ws.Cells(5, 3 + p).Value), -0.03, 0.03)
        Next
        Return CDbl(ws.Cells(12, 3 + prices).Value)
    End Function

    <Fact>
    Public Sub TemplateAndAnalysisFollowTheAnswers()
        AddInHost.TutorialReminders("all")
        Using ui As New UiDriver()
            Dim host As New AddInHost(ui)
            ui.Answer(Of ME4XL.frmPricingTemplate)(Sub(f)
                                                       UiDriver.Find(Of NumericUpDown)(f, "numPrices").Value = 5
                                                       UiDriver.Find(Of NumericUpDown)(f, "numRespondents").Value = 4
                                                       UiDriver.Find(Of Button)(f, "btnOK").PerformClick()
                                                   End Sub)
            host.Click("priceTmplCommandBarButton_Click")
            Dim wb = host.App.ActiveWorkbook
            Dim tmpl = DirectCast(wb.Worksheets("Pricing Template"), Excel.Worksheet)
            Assert.Equal("Scale Options", CStr(tmpl.Cells(5, 2).Value))
            Assert.Equal(0.5, CDbl(tmpl.Cells(6, 7).Value))
            Assert.Equal("Respondent 4", CStr(tmpl.Cells(16, 2).Value))

            Dim prices = New Double() {1, 2, 3, 4, 5}
            ' Willingness to buy falls fast with the price...
            TypeAnswers(tmpl, prices, New Integer(,) {{5, 5, 5, 4, 3}, {5, 5, 4, 3, 2}, {5, 4, 4, 3, 1}, {4, 4, 3, 2, 1}})
            Dim lowOptimum = RunAnalysis(host, ui, wb, 5)
            ' ... and then slowly: the revenue-maximising price moves up.
            TypeAnswers(tmpl, prices, New Integer(,) {{5, 5, 5, 5, 5}, {5, 5, 5, 5, 4}, {5, 5, 5, 4, 4}, {5, 5, 4, 4, 3}})
            Dim highOptimum = RunAnalysis(host, ui, wb, 5)
            Assert.InRange(lowOptimum, 2.0, 3.0)
            Assert.InRange(highOptimum, 3.3, 4.5)

            ' Cancelling a range prompt is refused with the code's message.
            wb.Activate()
            ui.Answer(Of ME4XL.frmPricingAnalysis)(Sub(f) UiDriver.Find(Of Button)(f, "btnNext").PerformClick())
            ui.AnswerNamed("RangeInputDialog", Sub(f) UiDriver.Find(Of Button)(f, "btnCancel").PerformClick())
            ui.AnswerMessage("OK")
            host.Click("priceRunCommandBarButton_Click")
            Assert.Equal(0, ui.Pending)
            Assert.Contains("No range selected", ui.Messages.Last())
        End Using
    End Sub

End Class
