' Drives the segmentation, classification and latent class commands end to end in Excel. Each test
' first queues its dialog answers on a UiDriver, in the order the dialogs come up, and then raises
' the command's click handler on an AddInHost, which shows those dialogs and uses the queued
' answers. Shared helpers do the common steps: TypedTemplate builds and fills the
' twelve-respondent template, AnswerOptions and AnswerRange answer the options dialog and the
' range prompts, and Segment runs a two-cluster segmentation. Members and AssertTwoGroups then
' read the Cluster Members table and check it. Afterwards each test asserts that nothing is left
' pending, and most also assert that no message was recorded.
Imports System.Windows.Forms
Imports Excel = Microsoft.Office.Interop.Excel

' Segmentation and Classification (Create Template, Run Segmentation, Run Classification) and Run
' Latent Class, started through Connect's click handlers behind the licence check, their dialogs and
' range prompts answered as a user would.
Public Class ClusterTests

    ' Twelve respondents in two clear groups: R1-R6 low on Price, R7-R12 high; Quality leans the same
    ' way, Service is noise. Discrimination data: Age follows the groups, Income does not.
    Private Shared ReadOnly Price As Double() = {2.1, 1.8, 2.4, 2.0, 1.7, 2.3, 8.2, 7.9, 8.4, 7.6, 8.1, 7.8}
    ''' <summary>
    ''' Quality's group means are 18.6 / 6 = 3.1 and 27.0 / 6 = 4.5, and the two groups' values do
    ''' not overlap (at most 3.8 against at least 3.9). Service's group means are 4.43 and 4.62,
    ''' which are close together.
    ''' </summary>
    Private Shared ReadOnly Quality As Double() = {2.4, 3.8, 2.6, 3.6, 3.0, 3.2, 4.0, 5.2, 3.9, 5.1, 4.5, 4.3}
    Private Shared ReadOnly Service As Double() = {5.0, 3.1, 4.2, 6.0, 4.8, 3.5, 4.1, 5.5, 3.3, 4.9, 6.1, 3.8}
    ''' <summary>
    ''' Age averages 168 / 6 = 28 in the low group and 311 / 6 = 51.8 in the high group. Income
    ''' averages 56 and 57.2, nearly the same.
    ''' </summary>
    Private Shared ReadOnly Age As Double() = {25, 31, 28, 22, 35, 27, 52, 47, 58, 44, 61, 49}
    Private Shared ReadOnly Income As Double() = {40, 75, 52, 61, 38, 70, 55, 42, 66, 73, 48, 59}

    ''' <summary>
    ''' Row 4 holds the headers that TypedTemplate types, and rows 5 to 16 hold the respondents (16
    ''' - 5 + 1 = 12). Column B is the id column and C to E are the three segmentation variables.
    ''' </summary>
    Private Const SegRange As String = "'Segmentation Data'!$B$4:$E$16"
    ''' <summary>
    ''' Uses the same rows as SegRange: the id column B, with Age and Income in C and D.
    ''' </summary>
    Private Const DiscRange As String = "'Discrimination Data'!$B$4:$D$16"

    ''' <summary>
    ''' Queues one answer for the next dialog named RangeInputDialog: it types the address and
    ''' presses OK. Call it once per prompt, before the click that raises the prompts.
    ''' </summary>
    Private Shared Sub AnswerRange(ByVal ui As UiDriver, ByVal address As String)
        ui.AnswerNamed("RangeInputDialog", Sub(f)
                                               UiDriver.Find(Of TextBox)(f, "txtAddress").Text = address
                                               UiDriver.Find(Of Button)(f, "btnOK").PerformClick()
                                           End Sub)
    End Sub

    ' Create Template with 12 respondents, 3 segmentation and (optionally) 2 discrimination
    ' variables, then the data typed in.
    Private Shared Function TypedTemplate(ByVal host As AddInHost, ByVal ui As UiDriver, ByVal disc As Boolean) As Excel.Workbook
        ' The answer is queued before the template command is clicked, because the dialog opens
        ' during that click.
        ui.Answer(Of ME4XL.frmClustTemplate)(Sub(f)
                                               UiDriver.Find(Of NumericUpDown)(f, "numSubjects").Value = 12
                                               UiDriver.Find(Of NumericUpDown)(f, "numDescriptors").Value = 3
                                               UiDriver.Find(Of NumericUpDown)(f, "numDiscriminators").Value = If(disc, 2, 0)
                                               UiDriver.Find(Of Button)(f, "btnOK").PerformClick()
                                           End Sub)
        host.Click("clustTmplCommandBarButton_Click")
        ' After the command, the new template is the active workbook, and everything below writes
        ' into it.
        Dim wb = host.App.ActiveWorkbook
        Dim ws As Excel.Worksheet = wb.Worksheets("Segmentation Data")
        ws.Range("C4").Value = "Price" : ws.Range("D4").Value = "Quality" : ws.Range("E4").Value = "Service"
        For i = 0 To 11
            ' Respondent i (0-based) goes to row 5 + i, so R1 lands in row 5 and R12 in row 16,
            ' which is the last row of both stored ranges.
            ws.Cells(5 + i, 2).Value = "R" & (i + 1)
            ws.Cells(5 + i, 3).Value = Price(i) : ws.Cells(5 + i, 4).Value = Quality(i) : ws.Cells(5 + i, 5).Value = Service(i)
        Next
        If disc Then
            Dim wd As Excel.Worksheet = wb.Worksheets("Discrimination Data")
            wd.Range("C4").Value = "Age" : wd.Range("D4").Value = "Income"
            For i = 0 To 11
                ' Only Age and Income are written on this sheet. Its column B ids are not typed
                ' here.
                wd.Cells(5 + i, 3).Value = Age(i) : wd.Cells(5 + i, 4).Value = Income(i)
            Next
        End If
        Return wb
    End Function

    ''' <summary>
    ''' Fills the segmentation options dialog: always two clusters, k-means or hierarchical, factor
    ''' input or radioSegDummy, discriminant analysis on or off, and radioHighlightLoHi. OK then
    ''' closes it.
    ''' </summary>
    Private Shared Sub AnswerOptions(ByVal ui As UiDriver, ByVal kmeans As Boolean, ByVal factor As Boolean, ByVal disc As Boolean)
        ui.Answer(Of ME4XL.frmClustAnalysis)(Sub(f)
                                               UiDriver.Find(Of NumericUpDown)(f, "numClusters").Value = 2
                                               UiDriver.Find(Of RadioButton)(f, If(kmeans, "radioTypeKMeans", "radioTypeHierarchical")).Checked = True
                                               UiDriver.Find(Of RadioButton)(f, If(factor, "radioFactor", "radioSegDummy")).Checked = True
                                               UiDriver.Find(Of CheckBox)(f, "checkDiscriminant").Checked = disc
                                               UiDriver.Find(Of RadioButton)(f, "radioHighlightLoHi").Checked = True
                                               UiDriver.Find(Of Button)(f, "btnOK").PerformClick()
                                           End Sub)
    End Sub

    ' Run Segmentation with 2 clusters on the typed template; returns the results sheet.
    Private Shared Function Segment(ByVal host As AddInHost, ByVal ui As UiDriver, ByVal kmeans As Boolean, ByVal disc As Boolean) As Excel.Worksheet
        ' The answers are queued in the order the dialogs come: options, segmentation range, and
        ' the discrimination range only when discriminant analysis is checked. The factor choice
        ' is always off here.
        AnswerOptions(ui, kmeans, False, disc)
        AnswerRange(ui, SegRange)
        If disc Then AnswerRange(ui, DiscRange)
        host.Click("clustRunCommandBarButton_Click")
        ' The results sheet is read from whatever workbook is active after the run.
        Return host.App.ActiveWorkbook.Worksheets("Segmentation Results")
    End Function

    ' The cluster of each respondent, from the "Cluster Members" table.
    Private Shared Function Members(ByVal ws As Excel.Worksheet) As Integer()
        ' Find locates the title cell. Respondent rows start three rows below it, and the cluster
        ' number is read from absolute column C, not relative to the title. Exactly twelve rows
        ' are read: with the title in row 40, they are rows 43 to 54.
        Dim top As Excel.Range = ws.Cells.Find("Cluster Members")
        Return Enumerable.Range(0, 12).Select(Function(i) CInt(ws.Cells(top.Row + 3 + i, 3).Value)).ToArray()
    End Function

    ''' <summary>
    ''' Cluster numbers are arbitrary, so labels are compared rather than expected: R1 to R6 must
    ''' share m(0), R7 to R12 must share m(6), and the two must differ. Both
    ''' {1,1,1,1,1,1,2,2,2,2,2,2} and its swap pass.
    ''' </summary>
    Private Shared Sub AssertTwoGroups(ByVal m As Integer())
        Assert.All(m.Take(6), Sub(c) Assert.Equal(m(0), c))
        Assert.All(m.Skip(6), Sub(c) Assert.Equal(m(6), c))
        Assert.NotEqual(m(0), m(6))
    End Sub

    <Fact>
    Public Sub CreateTemplateBuildsTheSegmentationTemplate()
        AddInHost.TutorialReminders("all")
        Using ui As New UiDriver()
            Dim host As New AddInHost(ui)
            Dim wb = TypedTemplate(host, ui, True)
            Assert.Equal(0, ui.Pending)
            Dim ws As Excel.Worksheet = wb.Worksheets("Segmentation Data")
            Assert.Equal("Observations / Segmentation Variables", ws.Range("B4").Value)
            Dim wd As Excel.Worksheet = wb.Worksheets("Discrimination Data")
            ' TypedTemplate wrote ids only on the segmentation sheet, so R3 here in row 7 (5 + 2)
            ' was placed by the template command itself.
            Assert.Equal("R3", CStr(wd.Range("B7").Value))
            Dim hidden As Excel.Worksheet = wb.Worksheets("clust_me_hidden")
            ' The hidden sheet keeps each value in the cell right of its label, which Offset(0, 1)
            ' reads. Contains allows extra text around the address.
            Assert.Contains("$B$4:$E$16", CStr(hidden.Cells.Find("Segmentation Data").Offset(0, 1).Value))
            Assert.Contains("$B$4:$D$16", CStr(hidden.Cells.Find("Discrimination Data").Offset(0, 1).Value))
            ' Both stored ranges hold the id column, so "ID present?" is 1.
            Assert.Equal(1, CInt(hidden.Cells.Find("ID present?").Offset(0, 1).Value))
        End Using
    End Sub

    <Fact>
    Public Sub WardSegmentationSplitsTheGroupsWithDendrogramDiagnosticsAndClassificationTables()
        AddInHost.TutorialReminders("all")
        Using ui As New UiDriver()
            Dim host As New AddInHost(ui)
            TypedTemplate(host, ui, True)
            ' Runs hierarchical clustering (kmeans False) with discriminant analysis, so both
            ' range prompts are answered.
            Dim ws = Segment(host, ui, False, True)
            Assert.Equal(0, ui.Pending)
            Assert.Empty(ui.Messages)
            AssertTwoGroups(Members(ws))
            Assert.Equal("Size", ws.Range("B5").Value)
            ' Each group has six members, so C5 is 6 whichever cluster number the low group gets.
            Assert.Equal(6, CInt(ws.Range("C5").Value))
            ' 0.5 is 6 / 12.
            Assert.Equal(0.5, CDbl(ws.Range("D6").Value), 6)
            ' Price: cluster means 2.05 and 8, overall 5.025
            Assert.Equal("Price", ws.Range("B12").Value)
            ' The low group's Price values sum to 2.1 + 1.8 + 2.4 + 2.0 + 1.7 + 2.3 = 12.3, and
            ' 12.3 / 6 = 2.05. All twelve values sum to 60.3, and 60.3 / 12 = 5.025.
            Assert.Equal(2.05, CDbl(ws.Range("C12").Value), 4)
            Assert.Equal(8.0, CDbl(ws.Range("D12").Value), 4)
            Assert.Equal(5.025, CDbl(ws.Range("E12").Value), 4)
            Dim res = host.App.ActiveWorkbook
            ' The hierarchical run leaves a diagnostics sheet that mentions Ward's and a chart
            ' named Dendogram. The discriminant option adds the two classification tables.
            Assert.NotNull(res.Worksheets("dia").Cells.Find("Ward's"))
            Assert.NotNull(res.Charts("Dendogram"))
            Assert.NotNull(ws.Cells.Find("Classification Weights"))
            Assert.NotNull(ws.Cells.Find("Classification Coefficients"))
        End Using
    End Sub

    <Fact>
    Public Sub KMeansOnFactorScoresSplitsTheGroups()
        AddInHost.TutorialReminders("all")
        Using ui As New UiDriver()
            Dim host As New AddInHost(ui)
            TypedTemplate(host, ui, False)
            ' Runs k-means on factors, with no discrimination. The factor dialog follows the range
            ' prompt, so its answer is queued third.
            AnswerOptions(ui, True, True, False)
            AnswerRange(ui, SegRange)
            ' suggested is filled when the factor dialog is answered during the click, and it is
            ' checked only after the click.
            Dim suggested As String = Nothing
            ui.Answer(Of ME4XL.frmFactor)(Sub(f)
                                            ' The recommended count is read before numFactors is
                                            ' set to 1.
                                            suggested = UiDriver.Find(Of TextBox)(f, "numRecommend").Text
                                            UiDriver.Find(Of NumericUpDown)(f, "numFactors").Value = 1
                                            UiDriver.Find(Of Button)(f, "btnOK").PerformClick()
                                        End Sub)
            host.Click("clustRunCommandBarButton_Click")
            Assert.Equal(0, ui.Pending)
            Assert.Empty(ui.Messages)
            ' One eigenvalue of the correlation matrix is above 1 (1.832, 0.962, 0.207).
            Assert.Equal("1", suggested)
            Dim ws As Excel.Worksheet = host.App.ActiveWorkbook.Worksheets("Segmentation Results")
            AssertTwoGroups(Members(ws))
            Dim loadings As Excel.Range = ws.Cells.Find("Factor Loadings")
            Assert.Equal("Price", loadings.Offset(3, 0).Value)
            ' A factor's sign is arbitrary, so only the size of Price's loading is checked. Price
            ' sits three rows below the title.
            Assert.True(Math.Abs(CDbl(loadings.Offset(3, 1).Value)) > 0.9)
            Assert.NotNull(host.App.ActiveWorkbook.Worksheets("factordia").Cells.Find("Eigenvalues"))
        End Using
    End Sub

    <Fact>
    Public Sub AnEmptyCellIsImputedByRegressionThroughTheMissingValuesDialog()
        AddInHost.TutorialReminders("all")
        Using ui As New UiDriver()
            Dim host As New AddInHost(ui)
            Dim wb = TypedTemplate(host, ui, False)
            ' R3's Service and R5's Quality are empty; R5's Service is a real 0.
            wb.Worksheets("Segmentation Data").Range("E7").Value = Nothing
            wb.Worksheets("Segmentation Data").Range("D9").Value = Nothing
            ' The typed 0 must come through screening unchanged, as the last assertion checks
            ' against the imputed data.
            wb.Worksheets("Segmentation Data").Range("E9").Value = 0
            AnswerOptions(ui, False, False, False)
            AnswerRange(ui, SegRange)
            ' Chooses regression imputation in the screening dialog, which is queued after the
            ' range answer.
            ui.Answer(Of ME4XL.frmDataScreeningSelectTask)(Sub(f)
                                                             UiDriver.Find(Of RadioButton)(f, "rdReg").Checked = True
                                                             UiDriver.Find(Of Button)(f, "cmdOK").PerformClick()
                                                         End Sub)
            host.Click("clustRunCommandBarButton_Click")
            Assert.Equal(0, ui.Pending)
            Dim ws As Excel.Worksheet = host.App.ActiveWorkbook.Worksheets("Segmentation Results")
            AssertTwoGroups(Members(ws))
            ' R3's Service is predicted by the least-squares fit of Service on Price and Quality over
            ' the ten complete rows (computed by hand: 4.051022), R5's Quality likewise (2.624801).
            Dim data As Excel.Worksheet = host.App.ActiveWorkbook.Worksheets("Data")
            ' E7 is row 5 + 2, which is R3's Service. D9 is row 5 + 4, which is R5's Quality. The
            ' imputed values are read from the Data sheet of the active workbook.
            Assert.Equal(4.051022, CDbl(data.Range("E7").Value), 5)
            Assert.Equal(2.624801, CDbl(data.Range("D9").Value), 5)
            Assert.Equal(0.0, CDbl(data.Range("E9").Value))
        End Using
    End Sub

    <Fact>
    Public Sub AConstantDiscriminationVariableIsDeletedWhenTheUserAgrees()
        AddInHost.TutorialReminders("all")
        Using ui As New UiDriver()
            Dim host As New AddInHost(ui)
            Dim wb = TypedTemplate(host, ui, True)
            ' Income becomes 50 for all twelve respondents, so it has zero variance.
            For i = 0 To 11
                wb.Worksheets("Discrimination Data").Cells(5 + i, 4).Value = 50
            Next
            AnswerOptions(ui, False, False, True)
            AnswerRange(ui, SegRange)
            AnswerRange(ui, DiscRange)
            ' The screening step offers to delete the constant variable. Yes is pressed, then the
            ' screening options are accepted; both answers are queued after the two ranges.
            ui.Answer(Of ME4XL.frmDataScreeningDeletePrompt)(Sub(f) UiDriver.Find(Of Button)(f, "btnYes").PerformClick())
            ui.Answer(Of ME4XL.frmDataScreenOptions)(Sub(f) UiDriver.Find(Of Button)(f, "cmdOK").PerformClick())
            host.Click("clustRunCommandBarButton_Click")
            Assert.Equal(0, ui.Pending)
            Assert.Empty(ui.Messages)
            Dim ws As Excel.Worksheet = host.App.ActiveWorkbook.Worksheets("Segmentation Results")
            ' Age stays three rows below the title, and the row after it is empty, so Income is
            ' gone from the discrimination variables.
            Dim disc As Excel.Range = ws.Cells.Find("Discrimination Variables")
            Assert.Equal("Age", disc.Offset(3, 0).Value)
            Assert.Null(disc.Offset(4, 0).Value)
        End Using
    End Sub

    <Fact>
    Public Sub RunClassificationAssignsNewObservationsToTheNearestSegment()
        AddInHost.TutorialReminders("all")
        Using ui As New UiDriver()
            Dim host As New AddInHost(ui)
            Dim wb = TypedTemplate(host, ui, True)
            Dim ws = Segment(host, ui, False, True)
            Dim res = host.App.ActiveWorkbook
            ' Offset(3, 1) from the title is R1's row, the first of the low group. Its cluster is
            ' the one the young new respondent should get.
            Dim lowSegment = CInt(ws.Cells.Find("Cluster Members").Offset(3, 1).Value)
            ' Both grids, header row and label column included: two segments (or variables) by one function.
            Dim w = CInt(ws.Cells.Find("Classification Weights").Row) + 3
            Dim c = CInt(ws.Cells.Find("Classification Coefficients").Row) + 3
            ' Each address covers rows w to w + 2 in columns B and C. With the weights title in
            ' row 30, w is 33 and the address is $B$33:$C$35.
            Dim weights = "'Segmentation Results'!$B$" & w & ":$C$" & (w + 2)
            Dim coefs = "'Segmentation Results'!$B$" & c & ":$C$" & (c + 2)
            ' Two new respondents, young and old, in the template's workbook.
            Dim nw As Excel.Worksheet = wb.Worksheets.Add()
            ' The new sheet goes into the template workbook wb, which the chooser picks below,
            ' while the results stay in res.
            nw.Name = "New"
            nw.Range("B2").Value = "Id" : nw.Range("C2").Value = "Age" : nw.Range("D2").Value = "Income"
            ' Both new respondents have Income 50, so only Age separates them: 24 lies among the
            ' low group's ages (22 to 35), and 60 among the high group's (44 to 61).
            nw.Range("B3").Value = "N1" : nw.Range("C3").Value = 24 : nw.Range("D3").Value = 50
            nw.Range("B4").Value = "N2" : nw.Range("C4").Value = 60 : nw.Range("D4").Value = 50
            ' The weights are read from the active workbook: the results.
            res.Activate()
            ' The answers follow the dialog order: classify dialog, weights range, coefficients
            ' range, workbook chooser, then $B$2:$D$4, which is the header row plus the two new
            ' respondents.
            ui.Answer(Of ME4XL.frmClassify)(Sub(f) UiDriver.Find(Of Button)(f, "btnOK").PerformClick())
            AnswerRange(ui, weights)
            AnswerRange(ui, coefs)
            ui.Answer(Of ME4XL.frmClassifyChooser)(Sub(f)
                                                     Dim lst = UiDriver.Find(Of ListBox)(f, "lstWorkbooks")
                                                     lst.SelectedItem = wb.Name
                                                     UiDriver.Find(Of Button)(f, "btnOK").PerformClick()
                                                 End Sub)
            AnswerRange(ui, "'New'!$B$2:$D$4")
            host.Click("clustClassifyCommandBarButton_Click")
            Assert.Equal(0, ui.Pending)
            Assert.Empty(ui.Messages)
            Dim cd As Excel.Worksheet = host.App.ActiveWorkbook.Worksheets("Classified Data")
            Assert.Equal("Predicted Cluster", cd.Range("E4").Value)
            Assert.Equal("N1", cd.Range("B5").Value)
            ' With clusters numbered 1 and 2, 3 - lowSegment gives the other one: 1 becomes 2 and
            ' 2 becomes 1.
            Assert.Equal(lowSegment, CInt(cd.Range("E5").Value))
            Assert.Equal(3 - lowSegment, CInt(cd.Range("E6").Value))
        End Using
    End Sub

    ' Answers the latent class options: at most two classes, the last variable's type (Nothing
    ' keeps it) and whether discrimination data follow.
    Private Shared Sub TwoClasses(ByVal ui As UiDriver, ByVal lastType As String, ByVal discrim As Boolean)
        ui.Answer(Of ME4XL.frmLatentClass)(Sub(f)
                                             ' Treats the last usrLCVariables control as the
                                             ' range's last column; for $A$1:$D$31 that is Gender.
                                             If lastType IsNot Nothing Then UiDriver.Find(Of ComboBox)(UiDriver.AllControls(f).OfType(Of ME4XL.usrLCVariables).Last(), "cmbType").SelectedItem = lastType
                                             UiDriver.Find(Of CheckBox)(f, "chkNumSeg").Checked = True
                                             UiDriver.Find(Of NumericUpDown)(f, "numSeg").Value = 2
                                             UiDriver.Find(Of CheckBox)(f, "chkDiscrim").Checked = discrim
                                             UiDriver.Find(Of Button)(f, "OK_Button").PerformClick()
                                         End Sub)
    End Sub

    <Fact>
    Public Sub RunLatentClassFindsTheTwoGroupsAndReportsThem()
        AddInHost.TutorialReminders("all")
        Using ui As New UiDriver()
            Dim host As New AddInHost(ui)
            ' Thirty respondents: the first fifteen low on both variables, the rest high; a
            ' discrimination variable follows the groups.
            Dim ws As Excel.Worksheet = host.App.Workbooks.Add().Sheets(1)
            ' Columns A to D form the model range (ID, Price, Quality, Gender), and E to G form
            ' the discrimination range with its own ID column. R1 to R30 are in rows 2 to 31.
            ws.Range("A1").Value = "ID" : ws.Range("B1").Value = "Price" : ws.Range("C1").Value = "Quality" : ws.Range("D1").Value = "Gender"
            ws.Range("E1").Value = "ID" : ws.Range("F1").Value = "Age" : ws.Range("G1").Value = "Income"
            For i = 0 To 29
                Dim hi = i >= 15
                ' Mod binds tighter than the subtraction, so (i * 7) Mod 11 runs over 0 to 10
                ' before 5 is taken off. That puts wobble between -0.5 and 0.5: i = 0 gives -0.5,
                ' and i = 1 gives (7 - 5) / 10 = 0.2.
                Dim wobble = ((i * 7) Mod 11 - 5) / 10.0
                ws.Cells(2 + i, 1).Value = "R" & (i + 1)
                ws.Cells(2 + i, 2).Value = If(hi, 8.0, 2.0) + wobble
                ' Quality moves against Price by half the wobble, staying near 3 or 7.
                ws.Cells(2 + i, 3).Value = If(hi, 7.0, 3.0) - wobble / 2
                ' Every third respondent (i = 0, 3, ..., 27) is M, which gives ten M and twenty F.
                ws.Cells(2 + i, 4).Value = If(i Mod 3 = 0, "M", "F")
                ws.Cells(2 + i, 5).Value = "R" & (i + 1)
                ' Mod binds before +, so Age is 25 or 50 plus a value from 0 to 8. The low group's
                ' ages fall in 25 to 33 and the high group's in 50 to 58. Income is 40 plus 0 to
                ' 22, unrelated to the groups.
                ws.Cells(2 + i, 6).Value = If(hi, 50.0, 25.0) + (i * 13) Mod 9
                ws.Cells(2 + i, 7).Value = 40.0 + (i * 17) Mod 23
            Next
            ' R1 gave no Price.
            ws.Range("B2").Value = Nothing
            ' The model range answer is queued first. It is followed by the options with three
            ' solutions, the discrimination range $E$1:$G$31, and the results chooser, whose first
            ' result's segment count is captured.
            AnswerRange(ui, "$A$1:$D$31")
            ui.Answer(Of ME4XL.frmLatentClass)(Sub(f)
                                                 ' Gender, a text column, is left out of the model.
                                                 UiDriver.Find(Of ComboBox)(UiDriver.AllControls(f).OfType(Of ME4XL.usrLCVariables).Last(), "cmbType").SelectedItem = "Ignore"
                                                 UiDriver.Find(Of CheckBox)(f, "chkNumSeg").Checked = True
                                                 UiDriver.Find(Of NumericUpDown)(f, "numSeg").Value = 2
                                                 UiDriver.Find(Of NumericUpDown)(f, "numSolutions").Value = 3
                                                 UiDriver.Find(Of CheckBox)(f, "chkDiscrim").Checked = True
                                                 UiDriver.Find(Of Button)(f, "OK_Button").PerformClick()
                                             End Sub)
            AnswerRange(ui, "$E$1:$G$31")
            Dim segments As String = Nothing
            ui.Answer(Of ME4XL.frmLatentChooseResults)(Sub(f)
                                                         segments = UiDriver.Find(Of Label)(UiDriver.AllControls(f).OfType(Of ME4XL.usrLCResult).First(), "lblSegs").Text
                                                         UiDriver.Find(Of Button)(f, "OK_Button").PerformClick()
                                                     End Sub)
            host.Click("clustLatentCommandBarButton_Click")
            Assert.Equal(0, ui.Pending)
            Assert.Empty(ui.Messages)
            Assert.Equal("2", segments)
            ' The report is read from the first sheet of the active workbook after the run.
            Dim res As Excel.Worksheet = host.App.ActiveWorkbook.Sheets(1)
            Assert.StartsWith("Result ", CStr(res.Name))
            ' Class sizes 15 and 15; Price means (after the Overall column) 2 and 8, in either order
            Assert.Equal(15, CInt(res.Range("C5").Value))
            Assert.Equal(15, CInt(res.Range("D5").Value))
            Dim price As Excel.Range = res.Cells.Find("Price")
            ' The two class means are sorted, so the check does not depend on which class comes
            ' first.
            Dim means = {CDbl(price.Offset(0, 2).Value), CDbl(price.Offset(0, 3).Value)}.OrderBy(Function(x) x).ToArray()
            ' R1's missing Price is left out of its class mean: the other fourteen average 2.0357.
            Assert.Equal(2.0357, means(0), 4)
            ' Over R2 to R15 the wobbles sum to 0.5, so the mean is 2 + 0.5 / 14 = 2.0357. Over
            ' R16 to R30 they sum to 0.2, giving 8 + 0.2 / 15 = 8.0133, which rounds to 8 at zero
            ' places.
            Assert.Equal(8.0, means(1), 0)
            ' Both classes' Price means lie far from the overall mean for classes of 15, so both are flagged.
            Assert.True(CBool(price.Offset(0, 2).Font.Bold) And CBool(price.Offset(0, 3).Font.Bold))
            ' Membership probabilities: each respondent belongs to its group's class.
            Dim members As Excel.Range = res.Cells.Find("Cluster membership")
            ' first is R1's class. The loop expects R1 to R15 in that class and R16 to R30 in the
            ' other one, 3 - first.
            Dim first = CInt(members.Offset(1, 0).Value)
            For i = 0 To 29
                Assert.Equal(If(i < 15, first, 3 - first), CInt(members.Offset(1 + i, 0).Value))
            Next
            Assert.NotNull(res.Cells.Find("Confusion Matrix"))
            ' Gender was set to Ignore, so it does not appear in the report.
            Assert.Null(res.Cells.Find("Gender"))

            ' Gender coded 1 (M) and 2 (F) and set to Discrete, with R4's left blank; the
            ' discrimination prompt is cancelled, so the run goes on without discrimination.
            ws.Activate()
            For i = 0 To 29
                ' Gender becomes numeric: 1 where i Mod 3 = 0, and 2 otherwise.
                ws.Cells(2 + i, 4).Value = If(i Mod 3 = 0, 1, 2)
            Next
            ' D5 is row 5, which is R4 (i = 3), an M. With it blank, 9 of the 29 remaining answers
            ' are 1, which is the 9 / 29 checked below.
            ws.Range("D5").Value = Nothing
            AnswerRange(ui, "$A$1:$D$31")
            TwoClasses(ui, "Discrete", True)
            ' Cancelling the discrimination range prompt is what drops discrimination, so no
            ' Confusion Matrix is written.
            ui.AnswerNamed("RangeInputDialog", Sub(f) UiDriver.Find(Of Button)(f, "btnCancel").PerformClick())
            ui.Answer(Of ME4XL.frmLatentChooseResults)(Sub(f) UiDriver.Find(Of Button)(f, "OK_Button").PerformClick())
            host.Click("clustLatentCommandBarButton_Click")
            Assert.Equal(0, ui.Pending)
            Assert.Empty(ui.Messages)
            res = host.App.ActiveWorkbook.Sheets(1)
            Dim gender As Excel.Range = res.Cells.Find("Gender")
            Assert.Equal("1", CStr(gender.Offset(1, 0).Value))
            Assert.Equal(9 / 29, CDbl(gender.Offset(1, 1).Value), 6)
            Assert.Null(res.Cells.Find("Confusion Matrix"))

            ' Discrimination by Age and twice Age: the discriminant analysis fails, and its message
            ' is shown.
            ws.Activate()
            For i = 0 To 29
                ' Column H becomes exactly twice Age from column F, inside the discrimination
                ' range $E$1:$H$31.
                ws.Cells(2 + i, 8).Value = 2 * CDbl(ws.Cells(2 + i, 6).Value)
            Next
            ' The model range now ends at Quality, so Gender is left out; passing Nothing to
            ' TwoClasses keeps the last variable's type.
            AnswerRange(ui, "$A$1:$C$31")
            TwoClasses(ui, Nothing, True)
            AnswerRange(ui, "$E$1:$H$31")
            ui.Answer(Of ME4XL.frmLatentChooseResults)(Sub(f) UiDriver.Find(Of Button)(f, "OK_Button").PerformClick())
            ' Queues an answer for the message box the failed discriminant step shows, which
            ' becomes the only message recorded at this point.
            ui.AnswerMessage()
            host.Click("clustLatentCommandBarButton_Click")
            Assert.Equal(0, ui.Pending)
            Assert.Contains("highly collinear", ui.Messages.Single())

            ' With no solution chosen the report step fails: its message is shown and no results
            ' workbook is added.
            Dim books As Integer = host.App.Workbooks.Count
            ' The workbook count taken just above lets the last assertion show that no workbook
            ' was added.
            ws.Activate()
            AnswerRange(ui, "$A$1:$C$31")
            TwoClasses(ui, Nothing, False)
            ui.Answer(Of ME4XL.frmLatentChooseResults)(Sub(f)
                                                         UiDriver.Find(Of CheckBox)(f, "chkReport").Checked = False
                                                         UiDriver.Find(Of Button)(f, "OK_Button").PerformClick()
                                                     End Sub)
            ui.AnswerMessage()
            host.Click("clustLatentCommandBarButton_Click")
            Assert.Equal(0, ui.Pending)
            ' Last reads the newest message, and Trim drops surrounding whitespace before the
            ' prefix check.
            Assert.StartsWith("Exception 1: ", ui.Messages.Last().Trim())
            Assert.Equal(books, host.App.Workbooks.Count)
        End Using
    End Sub

End Class
