Imports System.Windows.Forms
Imports Excel = Microsoft.Office.Interop.Excel

Public Class HostTests

    Private Shared Function Item(ByVal items As ToolStripItemCollection, ByVal caption As String) As ToolStripMenuItem
        Return items.OfType(Of ToolStripMenuItem).First(Function(i) i.Text = caption)
    End Function

    ' Opens the host's window, which loads the add-in (its licence dialog closed), and clicks
    ' Bass Forecasting Model > Create Template (the standard model, one scenario, no past data);
    ' returns the Bass menu.
    Private Shared Function StartWithBassTemplate(ByVal window As ExcelHost.HostWindow, ByVal ui As UiDriver) As ToolStripMenuItem
        AddInHost.TutorialReminders("all")
        AddInHost.SeedInstallation()
        ui.Answer(Of ME4XL.frmAboutMEXL)(Sub(f) f.Close())
        window.Show()
        Application.DoEvents()
        Assert.Equal(0, ui.Pending)
        window.RefreshWindow()
        Dim bass = Item(Item(window.Menu.Items, AddInHost.MenuName).DropDownItems, "Bass Forecasting Model")
        ui.Answer(Of ME4XL.frmBASSSimpleTemplate)(Sub(f)
                                                    UiDriver.Find(Of CheckBox)(f, "chkGenBassModel").Checked = False
                                                    UiDriver.Find(Of CheckBox)(f, "chkPastPeriods").Checked = False
                                                    UiDriver.Find(Of NumericUpDown)(f, "num_ForecastScenarios").Value = 1
                                                    UiDriver.Find(Of Button)(f, "cmdOK").PerformClick()
                                                End Sub)
        Item(bass.DropDownItems, "Create Template").PerformClick()
        window.RefreshWindow()
        Return bass
    End Function

    ' The host's start: the add-in loads (its licence dialog first), its menu shows with the
    ' analyses disabled, a Create Template click builds a workbook the grids show, a saved workbook
    ' opens again with its cells, and closing the window removes the menu.
    <Fact>
    Public Sub StartShowsTheMenuRunsATemplateKeepsSavedCellsAndClosesCleanly()
        Dim app As New Excel.Application()
        Dim window As New ExcelHost.HostWindow(app, New String() {})
        Using ui As New UiDriver()
            Dim bass = StartWithBassTemplate(window, ui)
            Assert.Equal(9, CType(bass.OwnerItem, ToolStripMenuItem).DropDownItems.OfType(Of ToolStripMenuItem).Count(Function(i) i.DropDownItems.Count > 0))
            Assert.False(Item(bass.DropDownItems, "Run Analysis").Enabled)
            Dim book = window.Books.SelectedTab
            Dim sheetTab = CType(book.Controls(0), TabControl).SelectedTab
            Assert.Equal("BASS Template", sheetTab.Text)
            Dim grid = CType(sheetTab.Controls(0), DataGridView)
            Assert.Equal("Total Market Potential", grid(1, 2).Value)

            Dim file = Path.Combine(Path.GetTempPath(), "host-" & Guid.NewGuid().ToString("N") & ".xlsx")
            app.ActiveWorkbook.SaveAs(file)
            app.Workbooks.Open(file)
            window.RefreshWindow()
            Assert.Equal("Total Market Potential", CType(app.ActiveWorkbook.Worksheets("BASS Template"), Excel.Worksheet).Range("B3").Value)

            window.Close()
            Assert.ThrowsAny(Of Exception)(Function() app.CommandBars.ActiveMenuBar.Controls(AddInHost.MenuName))
        End Using
    End Sub

    ' A click on the tab of a chart sheet that a job made shows the chart, and the window goes on.
    <Fact>
    Public Sub AChartSheetTabOpensAfterAJobMadeIt()
        Dim app As New Excel.Application()
        Dim window As New ExcelHost.HostWindow(app, New String() {})
        Using ui As New UiDriver()
            StartWithBassTemplate(window, ui)
            Dim ws = CType(app.ActiveWorkbook.Worksheets("BASS Template"), Excel.Worksheet)
            ws.Range("C10").Value = "Fast"
            ws.Range("C12").Value = 0.03
            ws.Range("C13").Value = 0.38
            ui.Answer(Of ME4XL.frmBASSAnalysis)(Sub(f)
                                                  UiDriver.Find(Of CheckBox)(f, "chkGenBASSModel").Checked = False
                                                  UiDriver.Find(Of Button)(f, "cmdNext").PerformClick()
                                              End Sub)
            For i = 1 To 2
                ui.AnswerNamed("RangeInputDialog", Sub(f) UiDriver.Find(Of Button)(f, "btnOK").PerformClick())
            Next
            ' Run Analysis sits behind the licence check: its handler's call is made directly.
            Dim bassJob As New ME4XL.BassAnalysis()
            bassJob.RunAnalysis(app, False)
            Assert.Equal(0, ui.Pending)
            ' A user's clicks on the forecast's worksheet tab, then on its chart's tab; the window
            ' rebuilds its tabs after each.
            Dim sheets As TabControl = Nothing
            Dim wndProc = GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            For Each isChart In {False, True}
                window.RefreshWindow()
                sheets = CType(window.Books.SelectedTab.Controls(0), TabControl)
                Dim r = sheets.GetTabRect(sheets.TabPages.IndexOf(sheets.TabPages.Cast(Of TabPage).First(Function(p) TypeOf p.Tag Is Excel.Chart = isChart)))
                For Each msg In {&H201, &H202}
                    wndProc.Invoke(sheets, New Object() {Message.Create(sheets.Handle, msg, New IntPtr(If(msg = &H201, 1, 0)), New IntPtr((r.Y + r.Height \ 2) << 16 Or (r.X + r.Width \ 2)))})
                Next
                window.RefreshWindow()
            Next
            sheets = CType(window.Books.SelectedTab.Controls(0), TabControl)
            Assert.IsType(Of Excel.Chart)(sheets.SelectedTab.Tag)
            Assert.StartsWith("Chart " & sheets.SelectedTab.Text, sheets.SelectedTab.Controls(0).Text)
            window.Close()
        End Using
    End Sub

End Class
