Imports System.Windows.Forms
Imports Excel = Microsoft.Office.Interop.Excel

Public Class HostTests

    Private Shared Function Item(ByVal items As ToolStripItemCollection, ByVal caption As String) As ToolStripMenuItem
        Return items.OfType(Of ToolStripMenuItem).First(Function(i) i.Text = caption)
    End Function

    ' The host's start: the add-in loads (its licence dialog first), its menu shows with the
    ' analyses disabled, a Create Template click builds a workbook the grids show, a saved workbook
    ' opens again with its cells, and closing the window removes the menu.
    <Fact>
    Public Sub StartShowsTheMenuRunsATemplateKeepsSavedCellsAndClosesCleanly()
        AddInHost.TutorialReminders("all")
        Dim app As New Excel.Application()
        Dim window As New ExcelHost.HostWindow(app, New String() {})
        Using ui As New UiDriver()
            ui.Answer(Of ME4XL.frmAboutMEXL)(Sub(f) f.Close())
            window.Show()
            Application.DoEvents()
            Assert.Equal(0, ui.Pending)
            window.RefreshWindow()
            Dim menu = Item(window.Menu.Items, AddInHost.MenuName)
            Assert.Equal(9, menu.DropDownItems.OfType(Of ToolStripMenuItem).Count(Function(i) i.DropDownItems.Count > 0))
            Dim bass = Item(menu.DropDownItems, "Bass Forecasting Model")
            Assert.False(Item(bass.DropDownItems, "Run Analysis").Enabled)

            ui.Answer(Of ME4XL.frmBASSSimpleTemplate)(Sub(f) UiDriver.Find(Of Button)(f, "cmdOK").PerformClick())
            Item(bass.DropDownItems, "Create Template").PerformClick()
            window.RefreshWindow()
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

End Class
