Imports System.Windows.Forms
Imports Excel = Microsoft.Office.Interop.Excel

' Customer Lifetime Value: Create Template and Run Analysis, raised through Connect's handlers on
' the loaded add-in, their dialogs and range prompts answered as a user would.
Public Class CLVTests

    ' Builds a template through Create Template: the simple form with a segment count, or the
    ' assistant with the segment names. Returns the template sheet.
    Private Shared Function NewTemplate(ByVal host As AddInHost, ByVal ui As UiDriver, ByVal segments As Integer, Optional ByVal names As String() = Nothing) As Excel.Worksheet
        ui.Answer(Of ME4XL.frmCLVTemplateMain)(Sub(f)
                                                 UiDriver.Find(Of RadioButton)(f, If(names Is Nothing, "rd_No", "rd_Yes")).Checked = True
                                                 UiDriver.Find(Of Button)(f, "cmd_OK").PerformClick()
                                             End Sub)
        If names Is Nothing Then
            ui.Answer(Of ME4XL.frmCLVSimpleTemplate)(Sub(f)
                                                       UiDriver.Find(Of NumericUpDown)(f, "num_Segments").Value = segments
                                                       UiDriver.Find(Of Button)(f, "cmd_OK").PerformClick()
                                                   End Sub)
        Else
            ui.Answer(Of ME4XL.frmCLVInteractiveTemplate)(Sub(f)
                                                            For Each n In names
                                                                UiDriver.Find(Of TextBox)(f, "txt_Segment").Text = n
                                                                UiDriver.Find(Of Button)(f, "cmd_Add").PerformClick()
                                                            Next
                                                            UiDriver.Find(Of Button)(f, "cmd_OK").PerformClick()
                                                        End Sub)
        End If
        host.Click("CLVTmplCommandBarButton_Click")
        Return DirectCast(host.App.ActiveWorkbook.Worksheets("CLV Template"), Excel.Worksheet)
    End Function

    ' Answers the next range prompt with its default; a default the host refuses is cancelled.
    Private Shared Sub AnswerRange(ByVal ui As UiDriver)
        ui.AnswerNamed("RangeInputDialog", Sub(f)
                                               UiDriver.Find(Of Button)(f, "btnOK").PerformClick()
                                               If f.Visible Then UiDriver.Find(Of Button)(f, "btnCancel").PerformClick()
                                           End Sub)
    End Sub

    ' Types two segments and their transitions into a 2-segment template (segment rows 6-8,
    ' matrix rows 16-18; the lost column E is the template's formula).
    Private Shared Sub TypeNumbers(ByVal ws As Excel.Worksheet)
        ws.Range("B6").Value = "Loyal" : ws.Range("C6").Value = 1000 : ws.Range("D6").Value = 100 : ws.Range("E6").Value = 20
        ws.Range("B7").Value = "Occasional" : ws.Range("C7").Value = 500 : ws.Range("D7").Value = 40 : ws.Range("E7").Value = 10
        ws.Range("C16").Value = 0.7 : ws.Range("D16").Value = 0.2
        ws.Range("C17").Value = 0.3 : ws.Range("D17").Value = 0.4
    End Sub

    Private Shared Sub AnswerAnalysisForm(ByVal ui As UiDriver, ByVal periods As Integer)
        ui.Answer(Of ME4XL.frmCLVAnalysis)(Sub(f)
                                             UiDriver.Find(Of NumericUpDown)(f, "num_Periods").Value = periods
                                             UiDriver.Find(Of RadioButton)(f, "rbTransactional").Checked = True
                                             UiDriver.Find(Of Button)(f, "cmd_Next").PerformClick()
                                         End Sub)
    End Sub

    <Fact>
    Public Sub SimpleTemplateBuildsTheTablesAndItsLostColumnFormulasEvaluate()
        AddInHost.TutorialReminders("all")
        Using ui As New UiDriver()
            Dim host As New AddInHost(ui)
            Dim ws = NewTemplate(host, ui, 2)
            Assert.Equal(0, ui.Pending)
            Assert.Empty(ui.Messages)
            Assert.Equal("Segment Description", ws.Range("B2").Value)
            Assert.Equal("Enter segment label 1 here", ws.Range("B6").Value)
            Assert.Equal("Lost customers", ws.Range("B8").Value)
            Assert.Equal("Transition Matrix", ws.Range("B11").Value)
            Assert.Equal("=1-SUM(C16:D16)", ws.Range("E16").Formula)
            ' The lost customers' row: no way back, all of it stays lost.
            Assert.Equal(1.0, CDbl(ws.Range("E18").Value))
            ws.Range("C16").Value = 0.6
            ws.Range("D16").Value = 0.3
            Assert.Equal(0.1, CDbl(ws.Range("E16").Value), 12)
            ' Typed over the lost column, a row that sums past 100% is flagged beside the matrix.
            ws.Range("E16").Value = 0.3
            Assert.Equal("Remove 20 percents", ws.Range("F16").Value)
            Dim hidden = DirectCast(host.App.ActiveWorkbook.Worksheets("me_clv_hidden"), Excel.Worksheet)
            Assert.Contains("$B$6:$E$8", CStr(hidden.Cells.Find("Segment Description Cell Range").Offset(0, 1).Value))
            Assert.Contains("$C$16:$E$18", CStr(hidden.Cells.Find("Transition Matrix Cell Range").Offset(0, 1).Value))
        End Using
    End Sub

    <Fact>
    Public Sub AssistantTemplateLabelsTheSegmentsAndLinksTheMatrixHeadings()
        AddInHost.TutorialReminders("all")
        Using ui As New UiDriver()
            Dim host As New AddInHost(ui)
            Dim ws = NewTemplate(host, ui, 0, {"Loyal", "Occasional"})
            Assert.Equal(0, ui.Pending)
            Assert.Empty(ui.Messages)
            Assert.Equal("Loyal", ws.Range("B6").Value)
            Assert.Equal("Occasional", ws.Range("B7").Value)
            Assert.Equal("Lost customers", ws.Range("B8").Value)
            ' The matrix's row and column headings are links to the segment labels.
            Assert.Equal("=B6", ws.Range("B16").Formula)
            Assert.Equal("Occasional", ws.Range("D15").Value)
        End Using
    End Sub

    <Fact>
    Public Sub RunAnalysisWritesLifetimeValuesOfTheMarkovProjection()
        AddInHost.TutorialReminders("all")
        Using ui As New UiDriver()
            Dim host As New AddInHost(ui)
            Dim ws = NewTemplate(host, ui, 2)
            TypeNumbers(ws)
            AnswerAnalysisForm(ui, 10)
            AnswerRange(ui)
            AnswerRange(ui)
            host.Click("CLVRunCommandBarButton_Click")
            Assert.Equal(0, ui.Pending)
            Assert.Empty(ui.Messages)
            Dim res = DirectCast(host.App.ActiveWorkbook.Worksheets("CLV Analysis"), Excel.Worksheet)

            ' By hand: d = 1/1.15, A the active block of the transition matrix, margins m, costs c.
            ' One customer in segment p is projected one period ahead before period N+1 is counted;
            ' he costs c_p up front, then each period the previous period's customers cost c.
            ' CLV_p = sum_k>=1 (dA)^k (m - d c) row p - d c_p  =  S (m - d c) - d c_p, S = (I-dA)^-1 - I.
            Dim d = 1 / 1.15
            Dim a11 = 1 - d * 0.7, a12 = -d * 0.2, a21 = -d * 0.3, a22 = 1 - d * 0.4
            Dim det = a11 * a22 - a12 * a21
            Dim s11 = a22 / det - 1, s12 = -a12 / det, s21 = -a21 / det, s22 = a11 / det - 1
            Dim n1 = 100 - d * 20, n2 = 40 - d * 10
            Dim clvLoyal = s11 * n1 + s12 * n2 - d * 20
            Dim clvOccasional = s21 * n1 + s22 * n2 - d * 10
            Assert.Equal("Customer lifetime value", res.Range("F4").Value)
            Assert.Equal("Loyal", res.Range("B5").Value)
            Assert.Equal(clvLoyal, CDbl(res.Range("F5").Value), 2)
            Assert.Equal(clvOccasional, CDbl(res.Range("F6").Value), 2)
            Assert.Equal(0.0, CDbl(res.Range("F7").Value))
            ' The customer base one period on: 1000*0.7 + 500*0.3 loyal, 1000*0.2 + 500*0.4 occasional.
            Dim grid = res.Cells.Find("Number Of Customers Per Segment")
            Assert.Equal(850.0, CDbl(grid.Offset(3, 1).Value), 9)
            Assert.Equal(400.0, CDbl(grid.Offset(4, 1).Value), 9)
        End Using
    End Sub

    <Fact>
    Public Sub RunAnalysisStopsOnATextEntryInTheTransitionMatrix()
        AddInHost.TutorialReminders("all")
        Using ui As New UiDriver()
            Dim host As New AddInHost(ui)
            Dim ws = NewTemplate(host, ui, 2)
            TypeNumbers(ws)
            ws.Range("D17").Value = "forty"
            Dim wbCount = host.App.Workbooks.Count
            AnswerAnalysisForm(ui, 10)
            AnswerRange(ui)
            AnswerRange(ui)
            ui.AnswerMessage("OK")
            host.Click("CLVRunCommandBarButton_Click")
            Assert.Equal(0, ui.Pending)
            Assert.Contains("Error in cell D17 : Please enter a numeric value. Invalid data.", ui.Messages.Single())
            Assert.Equal(wbCount, host.App.Workbooks.Count)
        End Using
    End Sub

End Class
