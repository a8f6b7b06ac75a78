Imports System.Windows.Forms
Imports Excel = Microsoft.Office.Interop.Excel

' GE Portfolio Matrix: Create Template and Run Analysis, raised through Connect's handlers on the
' loaded add-in, their dialogs and range prompts answered as a user would.
Public Class GETests

    ' Builds a template with the simple form and returns its workbook.
    Private Shared Function NewSimpleTemplate(ByVal host As AddInHost, ByVal ui As UiDriver, ByVal items As Integer, ByVal horFactors As Integer, ByVal verFactors As Integer, ByVal weights As Integer) As Excel.Workbook
        ' Answers are queued before the click that opens the dialogs. Choosing rd_No on the setup
        ' form leads to frmGESimpleTemplate, which takes the four counts; the assistant test
        ' leaves the setup default and gets frmGEInteractiveTemplate instead.
        ui.Answer(Of ME4XL.frmGESetupTemplate)(Sub(f)
                                                 UiDriver.Find(Of RadioButton)(f, "rd_No").Checked = True
                                                 UiDriver.Find(Of Button)(f, "cmd_OK").PerformClick()
                                             End Sub)
        ui.Answer(Of ME4XL.frmGESimpleTemplate)(Sub(f)
                                                  UiDriver.Find(Of NumericUpDown)(f, "num_Items").Value = items
                                                  UiDriver.Find(Of NumericUpDown)(f, "num_HorFactors").Value = horFactors
                                                  UiDriver.Find(Of NumericUpDown)(f, "num_VerFactors").Value = verFactors
                                                  UiDriver.Find(Of NumericUpDown)(f, "num_Weights").Value = weights
                                                  UiDriver.Find(Of Button)(f, "cmd_OK").PerformClick()
                                              End Sub)
        ' The click comes last so both queued answers are waiting; the template it builds becomes
        ' the active workbook, which is returned.
        host.Click("GETmplCommandBarButton_Click")
        Return host.App.ActiveWorkbook
    End Function

    ' The range a label of the hidden sheet points at, read back as the analysis reads it.
    Private Shared Function RangeOf(ByVal wb As Excel.Workbook, ByVal label As String) As Excel.Range
        Dim hidden = DirectCast(wb.Worksheets("ge_me_hidden"), Excel.Worksheet)
        ' The cell right of the label holds a sheet-qualified address such as 'GE
        ' Template'!$A$1:$D$3. Quotes are stripped and the text is split at the last "!", giving
        ' the sheet name GE Template and the address $A$1:$D$3.
        Dim s = CStr(hidden.Cells.Find(label).Offset(0, 1).Value).Replace("'", "")
        Dim i = s.LastIndexOf("!")
        Return DirectCast(wb.Worksheets(s.Substring(0, i)), Excel.Worksheet).Range(s.Substring(i + 1))
    End Function

    ' Writes a table of numbers into a range from its row r0 and column c0 on (1-based).
    Private Shared Sub Fill(ByVal rng As Excel.Range, ByVal r0 As Integer, ByVal c0 As Integer, ByVal values As Double(,))
        ' values(r, c) goes to rng.Cells(r0 + r, c0 + c), relative to the range's top-left cell.
        ' Fill(hr, 2, 2, …) therefore skips the label row and label column, so values(0, 0) lands
        ' in Cells(2, 2).
        For r = 0 To values.GetUpperBound(0)
            For c = 0 To values.GetUpperBound(1)
                rng.Cells(r0 + r, c0 + c).Value = values(r, c)
            Next
        Next
    End Sub

    ' Answers the next range prompt with its default; a default the host refuses is cancelled.
    Private Shared Sub AnswerRange(ByVal ui As UiDriver)
        ui.AnswerNamed("RangeInputDialog", Sub(f)
                                               UiDriver.Find(Of Button)(f, "btnOK").PerformClick()
                                               ' If the form is still visible after OK, the host
                                               ' refused the default address, and Cancel closes the
                                               ' form so the run does not hang.
                                               If f.Visible Then UiDriver.Find(Of Button)(f, "btnCancel").PerformClick()
                                           End Sub)
    End Sub

    ' Scores of one item: (sum w*r - sum w) / (4 sum w), from the factor ratings of that item.
    Private Shared Function Score(ByVal ratings As Double(,), ByVal item As Integer, ByVal weights As Double(,), ByVal k As Integer) As Double
        ' Rows of ratings and weights are factors, columns of ratings are items and columns of
        ' weights are weight sets. The result is (weighted mean − 1) / 4, mapping ratings 1..5
        ' onto 0..1. Alpha with set 0: ratings 5 and 4, weights 2 and 3, so sw = 5, swr = 22 and
        ' (22 − 5) / 20 = 0.85.
        Dim sw = 0.0, swr = 0.0
        For f = 0 To ratings.GetUpperBound(0)
            sw += weights(f, k)
            swr += weights(f, k) * ratings(f, item)
        Next
        Return (swr - sw) / (4 * sw)
    End Function

    <Fact>
    Public Sub SimpleTemplateLaysOutRatingsWeightsAndMarketSizes()
        AddInHost.TutorialReminders("all")
        Using ui As New UiDriver()
            Dim host As New AddInHost(ui)
            ' The template has 3 items, 2 horizontal factors, 4 vertical factors and 2 weight
            ' sets. Each ratings range has one label row and one label column, so the horizontal
            ' range is 3 × 4 and the vertical range has 5 rows.
            Dim wb = NewSimpleTemplate(host, ui, 3, 2, 4, 2)
            ' No queued answer is left over and no message box appeared.
            Assert.Equal(0, ui.Pending)
            Assert.Empty(ui.Messages)
            Dim hr = RangeOf(wb, "Horizontal Ratings")
            Assert.Equal("GE Template", hr.Worksheet.Name)
            Assert.Equal(3, hr.Rows.Count)
            Assert.Equal(4, hr.Columns.Count)
            Assert.Equal("Enter item 3 label here", hr.Cells(1, 4).Value)
            Assert.Equal("Enter factor 2 label here", hr.Cells(3, 1).Value)
            Dim hw = RangeOf(wb, "Horizontal Weights")
            Assert.Equal("Enter label for weight set 2", hw.Cells(1, 2).Value)
            Assert.Equal(5, RangeOf(wb, "Vertical Ratings").Rows.Count)
            Dim ms = RangeOf(wb, "Market sizes")
            ' Market sizes span the two weight-set rows plus… — the range is 2 rows by one column
            ' per item.
            Assert.Equal(2, ms.Rows.Count)
            Assert.Equal(3, ms.Columns.Count)
        End Using
    End Sub

    <Fact>
    Public Sub AssistantTemplateWritesTheNamedItemsFactorsAndDefaultWeights()
        AddInHost.TutorialReminders("all")
        Using ui As New UiDriver()
            Dim host As New AddInHost(ui)
            ' Leaving the setup form at its default leads to the interactive assistant rather than
            ' the simple form.
            ui.Answer(Of ME4XL.frmGESetupTemplate)(Sub(f) UiDriver.Find(Of Button)(f, "cmd_OK").PerformClick())
            ui.Answer(Of ME4XL.frmGEInteractiveTemplate)(
                Sub(f)
                    ' cmd_Next pages through the item page, the horizontal-factor page and the
                    ' vertical-factor page. A fourth click finishes the assistant.
                    Dim nextButton = UiDriver.Find(Of Button)(f, "cmd_Next")
                    Dim items = UiDriver.Find(Of UserControl)(f, "SelItems")
                    UiDriver.Find(Of TextBox)(items, "txt_ItemType").Text = "business units"
                    For Each n In {"Alpha", "Beta"}
                        UiDriver.Find(Of TextBox)(items, "txt_Items").Text = n
                        UiDriver.Find(Of Button)(items, "cmd_Add").PerformClick()
                    Next
                    nextButton.PerformClick()
                    ' Each array holds the page control's name, the title typed into txt_Item, and
                    ' then the factor names to add. The title becomes cell (1, 1) of the ratings
                    ' range, and the factors fill the rows below it in the order they were added.
                    For Each page In {New String() {"SelHorFactors", "Business strength", "Share", "Brand"}, New String() {"SelVerFactors", "Attractiveness", "Growth"}}
                        Dim ctl = UiDriver.Find(Of UserControl)(f, page(0))
                        UiDriver.Find(Of TextBox)(ctl, "txt_Item").Text = page(1)
                        For Each n In page.Skip(2)
                            UiDriver.Find(Of ComboBox)(ctl, "cmb_Items").Text = n
                            UiDriver.Find(Of Button)(ctl, "cmd_Add").PerformClick()
                        Next
                        nextButton.PerformClick()
                    Next
                    nextButton.PerformClick()
                End Sub)
            host.Click("GETmplCommandBarButton_Click")
            Assert.Equal(0, ui.Pending)
            Assert.Empty(ui.Messages)
            Dim wb = host.App.ActiveWorkbook
            Dim hr = RangeOf(wb, "Horizontal Ratings")
            Assert.Equal("Business strength", hr.Cells(1, 1).Value)
            Assert.Equal("Beta", hr.Cells(1, 3).Value)
            Assert.Equal("Brand", hr.Cells(3, 1).Value)
            Dim hw = RangeOf(wb, "Horizontal Weights")
            Assert.Equal("Weights", hw.Cells(1, 1).Value)
            ' No weight was typed, so the template writes 5 as each default weight under the
            ' "Weights" label.
            Assert.Equal(5.0, CDbl(hw.Cells(2, 1).Value))
            Dim vr = RangeOf(wb, "Vertical Ratings")
            Assert.Equal(2, vr.Rows.Count)
            Assert.Equal("Growth", vr.Cells(2, 1).Value)
        End Using
    End Sub

    <Fact>
    Public Sub RunAnalysisPlacesEachItemAtItsWeightedScoresOnOneChartPerWeightSet()
        AddInHost.TutorialReminders("all")
        Using ui As New UiDriver()
            Dim host As New AddInHost(ui)
            ' The template has 3 items, 2 horizontal factors, 2 vertical factors and 2 weight
            ' sets. Matrix rows are factors; weight columns are weight sets.
            Dim tmpl = NewSimpleTemplate(host, ui, 3, 2, 2, 2)
            Dim hRatings = New Double(,) {{5, 3, 1}, {4, 2, 2}}
            Dim hWeights = New Double(,) {{2, 5}, {3, 1}}
            Dim vRatings = New Double(,) {{1, 4, 5}, {3, 3, 2}}
            Dim vWeights = New Double(,) {{1, 4}, {1, 2}}
            Dim names = {"Alpha", "Beta", "Gamma"}
            Dim hr = RangeOf(tmpl, "Horizontal Ratings")
            Dim hw = RangeOf(tmpl, "Horizontal Weights")
            Dim ms = RangeOf(tmpl, "Market sizes")
            For i = 0 To 2
                hr.Cells(1, i + 2).Value = names(i)
                ' Row 2 of Market sizes gets 5, 10 and 15, which the charts must show as bubble
                ' sizes.
                ms.Cells(2, i + 1).Value = 5 * (i + 1)
            Next
            ' A "/" cannot stand in a sheet name, so the chart's name leaves it out.
            hw.Cells(1, 1).Value = "Fin/Ops"
            hw.Cells(1, 2).Value = "Growth"
            Fill(hr, 2, 2, hRatings)
            Fill(hw, 2, 1, hWeights)
            Fill(RangeOf(tmpl, "Vertical Ratings"), 2, 2, vRatings)
            Fill(RangeOf(tmpl, "Vertical Weights"), 2, 1, vWeights)
            ' After frmGEAnalysis, the run asks for five ranges in turn, and each is answered with
            ' its default.
            ui.Answer(Of ME4XL.frmGEAnalysis)(Sub(f) UiDriver.Find(Of Button)(f, "cmd_Next").PerformClick())
            For n = 1 To 5
                AnswerRange(ui)
            Next
            host.Click("GERunCommandBarButton_Click")
            Assert.Equal(0, ui.Pending)
            Assert.Empty(ui.Messages)

            Dim wb = host.App.ActiveWorkbook
            ' The analysis writes to a new workbook and copies the typed data onto its "GE Data"
            ' sheet.
            Assert.NotSame(tmpl, wb)
            ' The copy of the typed data on "GE Data".
            Dim copy = RangeOf(wb, "Horizontal Ratings")
            Assert.Equal("GE Data", copy.Worksheet.Name)
            Assert.Equal("Gamma", copy.Cells(1, 4).Value)
            ' Cell (3, 4) is Gamma's rating on the second horizontal factor, hRatings(1, 2) = 2.
            Assert.Equal(2.0, CDbl(copy.Cells(3, 4).Value))
            Assert.Equal(15.0, CDbl(RangeOf(wb, "Market sizes").Cells(2, 3).Value))

            Assert.Equal(2, wb.Charts.Count)
            For k = 0 To 1
                ' Each weight set gets its own chart sheet, named by its 1-based index and its
                ' label.
                Dim chrt = DirectCast(wb.Sheets("GE Matrix " & (k + 1) & " (" & {"FinOps", "Growth"}(k) & ")"), Excel.Chart)
                Assert.Equal(Excel.XlChartType.xlBubble3DEffect, chrt.ChartType)
                Assert.Equal(3, chrt.SeriesCollection.Count)
                For i = 0 To 2
                    Dim s = DirectCast(chrt.SeriesCollection(i + 1), Excel.Series)
                    Assert.Equal(names(i), s.Name)
                    ' X is the horizontal score and Y the vertical score, compared to 9 decimals.
                    ' For Alpha with set 0, Y uses ratings 1 and 3 with weights 1 and 1: (4 − 2) /
                    ' 8 = 0.25.
                    Assert.Equal(Score(hRatings, i, hWeights, k), CDbl(s.XValues(1)), 9)
                    Assert.Equal(Score(vRatings, i, vWeights, k), CDbl(s.Values(1)), 9)
                    Assert.Equal(5.0 * (i + 1), CDbl(s.BubbleSizes(1)))
                Next
                ' The plot area's picture is the blank background shipped beside the add-in.
                Assert.True(File.Exists(CStr(chrt.PlotArea.Fill.PictureFile)), CStr(chrt.PlotArea.Fill.PictureFile))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub RunAnalysisAsksAboutARatingOutsideOneToFiveAndStopsOnNo()
        AddInHost.TutorialReminders("all")
        Using ui As New UiDriver()
            Dim host As New AddInHost(ui)
            Dim tmpl = NewSimpleTemplate(host, ui, 2, 1, 1, 1)
            ' The template has one horizontal factor, and item 1's rating of 6 lies outside 1..5.
            Fill(RangeOf(tmpl, "Horizontal Ratings"), 2, 2, New Double(,) {{6, 3}})
            Dim count = host.App.Workbooks.Count
            ui.Answer(Of ME4XL.frmGEAnalysis)(Sub(f) UiDriver.Find(Of Button)(f, "cmd_Next").PerformClick())
            ' Only one range prompt comes before the out-of-range check asks its question.
            AnswerRange(ui)
            ' Answering No stops the run.
            ui.AnswerMessage("No")
            host.Click("GERunCommandBarButton_Click")
            Assert.Equal(0, ui.Pending)
            Assert.Contains("All Horizontal Ratings should range between 1 and 5.", ui.Messages.Single())
            ' An unchanged workbook count shows that no output workbook was created.
            Assert.Equal(count, host.App.Workbooks.Count)
        End Using
    End Sub

End Class
