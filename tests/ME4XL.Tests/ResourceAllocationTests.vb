Imports System.Windows.Forms
Imports Excel = Microsoft.Office.Interop.Excel

' Resource Allocation: Create Template (assistant and simple form), Calibrate Response Curves and
' Run Analysis, raised through Connect's handlers on the loaded add-in (Calibrate and Run behind
' the licence check), their dialogs and range prompts answered as a user would.
Public Class ResourceAllocationTests

    ' The base and recommended scenarios of a 2-segment template (names, efforts, outcomes).
    Private Const Base As String = "'Scenario'!$C$4:$D$6"
    Private Const Recommended As String = "'Scenario'!$C$11:$D$13"

    ' Answers the next range prompt with the given address.
    Private Shared Sub AnswerRange(ByVal ui As UiDriver, ByVal address As String)
        ui.AnswerNamed("RangeInputDialog", Sub(f)
                                               UiDriver.Find(Of TextBox)(f, "txtAddress").Text = address
                                               UiDriver.Find(Of Button)(f, "btnOK").PerformClick()
                                           End Sub)
    End Sub

    <Fact>
    Public Sub AssistantTemplateAndCalibrationOfAbsoluteLevels()
        AddInHost.TutorialReminders("all")
        Using ui As New UiDriver()
            Dim host As New AddInHost(ui)
            ui.Answer(Of ME4XL.frmReAllocTemplateMain)(Sub(f) UiDriver.Find(Of Button)(f, "cmd_OK").PerformClick())
            ui.Answer(Of ME4XL.frmReAllocInteractiveTemplateOptions)(
                Sub(f)
                    Dim nextButton = UiDriver.Find(Of Button)(f, "btnNext")
                    UiDriver.Find(Of TextBox)(f, "txtEffortUnit").Text = "reps"
                    UiDriver.Find(Of TextBox)(f, "txtOutcomeUnit").Text = "sales"
                    UiDriver.Find(Of RadioButton)(f, "rbAbsoluteEffort").Checked = True
                    UiDriver.Find(Of RadioButton)(f, "rbAbsoluteOutcome").Checked = True
                    nextButton.PerformClick()
                    For Each name In {"North", "South"}
                        UiDriver.Find(Of TextBox)(f, "txtSegment").Text = name
                        UiDriver.Find(Of Button)(f, "btnAdd").PerformClick()
                    Next
                    nextButton.PerformClick()
                    Dim values = {New Decimal() {10, 500, 20, 3}, New Decimal() {30, 900, 20, 2}}
                    Dim rows = UiDriver.AllControls(f).OfType(Of ME4XL.usrRASegment)().ToList()
                    For i = 0 To 1
                        UiDriver.Find(Of NumericUpDown)(rows(i), "numCurrentEffort").Value = values(i)(0)
                        UiDriver.Find(Of NumericUpDown)(rows(i), "numCurrentOutcome").Value = values(i)(1)
                        UiDriver.Find(Of NumericUpDown)(rows(i), "numCostPerEffort").Value = values(i)(2)
                        UiDriver.Find(Of NumericUpDown)(rows(i), "numGrossMarginPerOutcome").Value = values(i)(3)
                    Next
                    nextButton.PerformClick()
                End Sub)
            host.Click("RATmplCommandBarButton_Click")
            Assert.Equal(0, ui.Pending)
            Assert.Empty(ui.Messages)
            Dim wb = host.App.ActiveWorkbook
            Dim sc = DirectCast(wb.Worksheets("Scenario"), Excel.Worksheet)
            Assert.Equal("North", CStr(sc.Cells(4, 3).Value))
            Assert.Equal(30.0, CDbl(sc.Cells(5, 4).Value))
            ' Totals: efforts at their costs, outcomes at their margins, and the net margin.
            Assert.Equal(10 * 20 + 30 * 20, CDbl(sc.Cells(5, 5).Value))
            Assert.Equal(500 * 3 + 900 * 2, CDbl(sc.Cells(6, 5).Value))
            Assert.Equal(3300 - 800, CDbl(sc.Cells(6, 6).Value))
            Dim cal = DirectCast(wb.Worksheets("Calibration"), Excel.Worksheet)
            Assert.Equal("reps for South", CStr(cal.Cells(5, 5).Value))
            ' Absolute efforts: half, current and one and a half of the base effort.
            Assert.Equal(5.0, CDbl(cal.Cells(7, 3).Value))
            Assert.Equal(10.0, CDbl(cal.Cells(8, 3).Value))
            Assert.Equal(45.0, CDbl(cal.Cells(9, 5).Value))
            Assert.Equal(900.0, CDbl(cal.Cells(8, 6).Value))

            ' Outcomes typed at no, half, 1.5 times and saturated effort; Calibrate fits each
            ' segment's curve, and its formula gives back the typed outcomes at those efforts.
            Dim outcomes = {New Double() {100, 350, 600, 700}, New Double() {200, 600, 1100, 1500}}
            For s = 0 To 1
                cal.Cells(6, 4 + 2 * s).Value = outcomes(s)(0)
                cal.Cells(7, 4 + 2 * s).Value = outcomes(s)(1)
                cal.Cells(9, 4 + 2 * s).Value = outcomes(s)(2)
                cal.Cells(10, 4 + 2 * s).Value = outcomes(s)(3)
            Next
            wb.Activate()
            ui.Answer(Of ME4XL.frmRACalibrate)(Sub(f) UiDriver.Find(Of Button)(f, "btnNext").PerformClick())
            AnswerRange(ui, "'Calibration'!$C$5:$F$10") : AnswerRange(ui, Base) : AnswerRange(ui, Recommended)
            host.Click("RACalibrateCommandBarButton_Click")
            Assert.Equal(0, ui.Pending)
            For s = 0 To 1
                Dim current = CDbl(sc.Cells(5, 3 + s).Value)
                For Each p In {New Double() {0, outcomes(s)(0)}, New Double() {0.5, outcomes(s)(1)}, New Double() {1, CDbl(sc.Cells(6, 3 + s).Value)}, New Double() {1.5, outcomes(s)(2)}}
                    sc.Cells(12, 3 + s).Value = p(0) * current
                    Assert.InRange(CDbl(sc.Cells(13, 3 + s).Value), p(1) * 0.92, p(1) * 1.08)
                Next
            Next
        End Using
    End Sub

    <Fact>
    Public Sub CalibrateAndRunMoveEffortsToABetterAllocation()
        AddInHost.TutorialReminders("all")
        Using ui As New UiDriver()
            Dim host As New AddInHost(ui)
            ' Simple template: two segments, relative efforts and outcomes.
            ui.Answer(Of ME4XL.frmReAllocTemplateMain)(Sub(f)
                                                          UiDriver.Find(Of RadioButton)(f, "rd_No").Checked = True
                                                          UiDriver.Find(Of Button)(f, "cmd_OK").PerformClick()
                                                      End Sub)
            ui.Answer(Of ME4XL.frmReAllocSimpleTemplate)(Sub(f)
                                                            UiDriver.Find(Of NumericUpDown)(f, "num_Segments").Value = 2
                                                            UiDriver.Find(Of Button)(f, "cmd_OK").PerformClick()
                                                        End Sub)
            host.Click("RATmplCommandBarButton_Click")
            Assert.Equal(0, ui.Pending)
            Dim wb = host.App.ActiveWorkbook
            Dim sc = DirectCast(wb.Worksheets("Scenario"), Excel.Worksheet)
            Dim cal = DirectCast(wb.Worksheets("Calibration"), Excel.Worksheet)
            Assert.Equal("Enter segment label 2 here", CStr(sc.Cells(4, 4).Value))
            Assert.Equal("None", CStr(cal.Cells(6, 3).Value))

            ' Base scenario: the same effort in both segments, different returns on more of it.
            sc.Cells(4, 3).Value = "East" : sc.Cells(4, 4).Value = "West"
            sc.Cells(5, 3).Value = 100 : sc.Cells(5, 4).Value = 100
            sc.Cells(6, 3).Value = 1000 : sc.Cells(6, 4).Value = 1000
            sc.Cells(19, 3).Value = 1 : sc.Cells(19, 4).Value = 1
            sc.Cells(20, 3).Value = 1 : sc.Cells(20, 4).Value = 1
            ' Outcomes (share of the current one) at no, half, 1.5 times and saturated effort.
            Dim curves = {New Double() {0.5, 0.8, 1.1, 1.2}, New Double() {0.1, 0.5, 1.5, 2.5}}
            For s = 0 To 1
                cal.Cells(6, 4 + 2 * s).Value = curves(s)(0)
                cal.Cells(7, 4 + 2 * s).Value = curves(s)(1)
                cal.Cells(9, 4 + 2 * s).Value = curves(s)(2)
                cal.Cells(10, 4 + 2 * s).Value = curves(s)(3)
            Next

            wb.Activate()
            ui.Answer(Of ME4XL.frmRACalibrate)(Sub(f) UiDriver.Find(Of Button)(f, "btnNext").PerformClick())
            AnswerRange(ui, "'Calibration'!$C$5:$F$10") : AnswerRange(ui, Base) : AnswerRange(ui, Recommended)
            host.Click("RACalibrateCommandBarButton_Click")
            Assert.Equal(0, ui.Pending)
            ' Each segment's predicted outcome is its fitted curve of the recommended effort, through
            ' the current point.
            For s = 0 To 1
                Assert.StartsWith("=", CStr(sc.Cells(13, 3 + s).Formula))
                Assert.Equal(100.0, CDbl(sc.Cells(12, 3 + s).Value))
                Assert.Equal(1000.0, CDbl(sc.Cells(13, 3 + s).Value), 0)
            Next
            Dim baseTarget = CDbl(sc.Cells(6, 6).Value)

            ' Run with the total effort held at its base level, diagnostics asked for.
            wb.Activate()
            ui.Answer(Of ME4XL.frmRAAnalysis)(Sub(f)
                                                  UiDriver.Find(Of CheckBox)(f, "cbDiagnostics").Checked = True
                                                  UiDriver.Find(Of Button)(f, "btnNext").PerformClick()
                                              End Sub)
            AnswerRange(ui, Base) : AnswerRange(ui, Recommended) : AnswerRange(ui, "'Scenario'!$F$13")
            ui.Answer(Of ME4XL.frmRAConstraints)(Sub(f)
                                                     Dim glob = UiDriver.AllControls(f).OfType(Of ME4XL.usrRAConstraint)().First(Function(c) UiDriver.Find(Of Label)(c, "lblSegmentName").Text = "Global effort")
                                                     UiDriver.Find(Of NumericUpDown)(glob, "numMaximum").Value = 200
                                                     UiDriver.Find(Of Button)(f, "btnNext").PerformClick()
                                                 End Sub)
            host.Click("RARunCommandBarButton_Click")
            Assert.Equal(0, ui.Pending)
            Dim east = CDbl(sc.Cells(12, 3).Value), west = CDbl(sc.Cells(12, 4).Value)
            Assert.True(east + west <= 200.5, "total effort " & (east + west))
            ' Effort moves to the segment whose curve still rises.
            Assert.True(west > east, "east " & east & ", west " & west)
            Assert.True(CDbl(sc.Cells(13, 6).Value) > baseTarget + 1, "target " & CStr(sc.Cells(13, 6).Value) & ", base " & baseTarget)
            Dim diag = DirectCast(host.App.ActiveWorkbook.Worksheets("Diagnostics"), Excel.Worksheet)
            Assert.Equal(west, CDbl(diag.Cells(6, 4).Value), 3)

            ' A base and a recommended range of different widths are refused with the code's
            ' message; Retry asks for the ranges again, and the constraints are then cancelled.
            wb.Activate()
            ui.Answer(Of ME4XL.frmRAAnalysis)(Sub(f) UiDriver.Find(Of Button)(f, "btnNext").PerformClick())
            AnswerRange(ui, Base)
            AnswerRange(ui, "'Scenario'!$C$11:$C$13")
            ui.AnswerMessage("Retry")
            AnswerRange(ui, Base) : AnswerRange(ui, Recommended) : AnswerRange(ui, "'Scenario'!$F$13")
            ui.Answer(Of ME4XL.frmRAConstraints)(Sub(f) UiDriver.Find(Of Button)(f, "btnCancel").PerformClick())
            host.Click("RARunCommandBarButton_Click")
            Assert.Equal(0, ui.Pending)
            Assert.Contains("Please select same number of segments.", ui.Messages.Last())
        End Using
    End Sub

End Class
