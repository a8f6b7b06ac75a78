' Stand-in for the spreadsheet host's window (the host program can't run here). It creates the host's
' Application (stubs/Office), loads the add-in as the host does (CreateObject("ME4XL.Connect"), then
' OnConnection; OnBeginShutdown and OnDisconnection on close), shows the menu bar the add-in builds,
' the sheets of the open workbooks in editable grids and the status bar text, and opens and saves
' .xlsx files. Nothing more.
Imports Microsoft.Office.Core
Imports Extensibility
Imports Excel = Microsoft.Office.Interop.Excel

Public Module Program
    <STAThread>
    Public Sub Main(ByVal args() As String)
        Application.EnableVisualStyles()
        ' The host shows an error that leaves a command or one of the add-in's forms, and goes on.
        AddHandler Application.ThreadException, Sub(s, e) MessageBox.Show(e.Exception.Message, "Spreadsheet host", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Application.Run(New HostWindow(New Excel.Application(), args))
    End Sub
End Module

Public Class HostWindow
    Inherits Form

    Public ReadOnly App As Excel.Application
    Public AddIn As IDTExtensibility2
    Public ReadOnly Menu As New MenuStrip
    Public ReadOnly Books As New TabControl With {.Dock = DockStyle.Fill}
    Private ReadOnly _status As New StatusStrip
    Private ReadOnly _statusText As New ToolStripStatusLabel
    Private ReadOnly _fileMenu As New ToolStripMenuItem("&File")
    ''' <summary>
    ''' The host redraws as soon as a sheet or its menu changes. Here a change only shows when this
    ''' timer's tick finds a flag set, so the window can lag the add-in by up to a quarter second,
    ''' and every workbook's grids are then rebuilt from scratch.
    ''' </summary>
    Private ReadOnly _timer As New Timer With {.Interval = 250}
    Private _sheetsChanged As Boolean = True
    Private _menuChanged As Boolean = True
    Private _building As Boolean

    Public Sub New(ByVal application As Excel.Application, ByVal files() As String)
        App = application
        Text = "Spreadsheet host"
        Width = 1000 : Height = 700
        _fileMenu.DropDownItems.Add("&Open...", Nothing, AddressOf OpenFile)
        _fileMenu.DropDownItems.Add("Save &As...", Nothing, AddressOf SaveFile)
        _fileMenu.DropDownItems.Add("E&xit", Nothing, Sub() Close())
        _status.Items.Add(_statusText)
        Controls.Add(Books)
        Controls.Add(_status)
        Controls.Add(Menu)
        MainMenuStrip = Menu
        For Each f As String In files
            App.Workbooks.Open(IO.Path.GetFullPath(f))
        Next
        If App.Workbooks.Count = 0 Then App.Workbooks.Add()
        AddHandler App.WorkbooksChanged, Sub() _sheetsChanged = True
        AddHandler App.SheetChange, Sub(sh, target) _sheetsChanged = True
        AddHandler App.StatusBarChanged, Sub() _statusText.Text = If(TypeOf App.StatusBar Is String, CStr(App.StatusBar), "Ready")
        AddHandler CommandBarControls.Changed, Sub() _menuChanged = True
        AddHandler Books.SelectedIndexChanged, AddressOf BookSelected
        AddHandler _timer.Tick, Sub() RefreshWindow()
        RefreshWindow()
    End Sub

    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        MyBase.OnShown(e)
        LoadAddIn()
        RefreshWindow()
        _timer.Start()
    End Sub

    ''' <summary>Loads the add-in the way the host does at its start.</summary>
    Public Sub LoadAddIn()
        Reflection.Assembly.LoadFrom(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ME4XL.dll"))
        AddIn = CType(CreateObject("ME4XL.Connect"), IDTExtensibility2)
        Dim custom As Array = New Object() {}
        ' Passes ext_cm_AfterStartup even though the add-in is loaded as the window first appears.
        ' The host passes ext_cm_Startup for an add-in loaded at its own start and then calls
        ' OnStartupComplete; neither happens here.
        AddIn.OnConnection(App, ext_ConnectMode.ext_cm_AfterStartup, Nothing, custom)
    End Sub

    Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
        _timer.Stop()
        If AddIn IsNot Nothing Then
            Dim custom As Array = New Object() {}
            AddIn.OnBeginShutdown(custom)
            AddIn.OnDisconnection(ext_DisconnectMode.ext_dm_HostShutdown, custom)
            AddIn = Nothing
        End If
        MyBase.OnFormClosing(e)
    End Sub

    Public Sub RefreshWindow()
        If _menuChanged Then
            _menuChanged = False
            BuildMenu()
        End If
        If _sheetsChanged Then
            _sheetsChanged = False
            BuildBooks()
        End If
    End Sub

    ' --- menu bar: popups become menus, buttons items; a click raises the button's Click ---

    Private Sub BuildMenu()
        Menu.Items.Clear()
        Menu.Items.Add(_fileMenu)
        For Each c As CommandBarControl In App.CommandBars.ActiveMenuBar.Controls
            If c.Visible Then Menu.Items.Add(ToItem(c))
        Next
    End Sub

    Private Function ToItem(ByVal c As CommandBarControl) As ToolStripMenuItem
        Dim item As New ToolStripMenuItem(c.Caption) With {.Enabled = c.Enabled, .Tag = c}
        If TypeOf c Is CommandBarPopup Then
            For Each child As CommandBarControl In CType(c, CommandBarPopup).Controls
                If Not child.Visible Then Continue For
                If child.BeginGroup AndAlso item.DropDownItems.Count > 0 Then item.DropDownItems.Add(New ToolStripSeparator)
                item.DropDownItems.Add(ToItem(child))
            Next
        Else
            AddHandler item.Click, Sub() c.Execute()
        End If
        Return item
    End Function

    ' --- workbook tabs, each with its sheet tabs; a worksheet is an editable grid ---

    Private Sub BuildBooks()
        _building = True
        Try
            ' Focus leaves the sheet tabs first: Mono's TabControl fails when the focused one is removed.
            Books.Focus()
            Books.TabPages.Clear()
            For Each wb As Excel.Workbook In App.Workbooks
                Dim page As New TabPage(wb.Name) With {.Tag = wb}
                Dim sheets As New TabControl With {.Dock = DockStyle.Fill, .Alignment = TabAlignment.Bottom}
                For Each sh As Object In wb.Sheets
                    If TypeOf sh Is Excel.Worksheet AndAlso CInt(CType(sh, Excel.Worksheet).Visible) <> CInt(Excel.XlSheetVisibility.xlSheetVisible) Then Continue For
                    Dim sp As New TabPage(CStr(sh.Name)) With {.Tag = sh}
                    sp.Controls.Add(If(TypeOf sh Is Excel.Worksheet, SheetGrid(CType(sh, Excel.Worksheet)), ChartText(CType(sh, Excel.Chart))))
                    sheets.TabPages.Add(sp)
                    If sh Is wb.ActiveSheet Then sheets.SelectedTab = sp
                Next
                AddHandler sheets.SelectedIndexChanged, AddressOf SheetSelected
                page.Controls.Add(sheets)
                Books.TabPages.Add(page)
                If wb Is App.ActiveWorkbook Then Books.SelectedTab = page
            Next
        Finally
            _building = False
        End Try
    End Sub

    Private Function SheetGrid(ByVal ws As Excel.Worksheet) As DataGridView
        Dim used As Excel.Range = ws.UsedRange
        ' Only the used range plus 10 rows and 3 columns, and at least 40 rows and 15 columns, is
        ' shown, whereas the host's sheet reaches far beyond; a cell outside this block cannot be
        ' reached for editing here.
        Dim rows As Integer = Math.Max(used.Rows.Count + 10, 40), cols As Integer = Math.Max(used.Columns.Count + 3, 15)
        Dim grid As New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False, .Tag = ws,
            .ColumnCount = cols, .RowCount = rows, .RowHeadersWidth = 60, .SelectionMode = DataGridViewSelectionMode.CellSelect}
        For c As Integer = 1 To cols
            grid.Columns(c - 1).HeaderText = ColumnName(c)
            grid.Columns(c - 1).SortMode = DataGridViewColumnSortMode.NotSortable
        Next
        Dim values As Object = ws.Range(ws.Cells(1, 1), ws.Cells(used.Rows.Count, used.Columns.Count)).Value
        For r As Integer = 1 To rows
            grid.Rows(r - 1).HeaderCell.Value = CStr(r)
            If r > used.Rows.Count Then Continue For
            For c As Integer = 1 To used.Columns.Count
                grid(c - 1, r - 1).Value = If(TypeOf values Is Array, CType(values, Object(,))(r, c), values)
            Next
        Next
        AddHandler grid.CellBeginEdit, Sub(s, e) grid(e.ColumnIndex, e.RowIndex).Value = ws.Cells(e.RowIndex + 1, e.ColumnIndex + 1).Formula
        AddHandler grid.CellEndEdit, Sub(s, e) ws.Cells(e.RowIndex + 1, e.ColumnIndex + 1).Value = CStr(If(grid(e.ColumnIndex, e.RowIndex).Value, ""))
        Return grid
    End Function

    ''' <summary>Charts are recorded, not drawn: the sheet lists what the chart holds.</summary>
    Private Function ChartText(ByVal ch As Excel.Chart) As Control
        Dim lines As New List(Of String) From {"Chart " & ch.Name & ", type " & CStr(ch.ChartType)}
        For i As Integer = 1 To ch.SeriesCollection.Count
            Dim s As Excel.Series = ch.SeriesCollection(i)
            lines.Add("Series " & i & ": " & CStr(s.Name))
        Next
        Return New TextBox With {.Multiline = True, .ReadOnly = True, .Dock = DockStyle.Fill, .Text = String.Join(vbCrLf, lines)}
    End Function

    Private Shared Function ColumnName(ByVal c As Integer) As String
        Dim s As String = ""
        While c > 0
            s = Chr(65 + (c - 1) Mod 26) & s
            c = (c - 1) \ 26
        End While
        Return s
    End Function

    Private Sub BookSelected(ByVal sender As Object, ByVal e As EventArgs)
        If _building OrElse Books.SelectedTab Is Nothing Then Return
        CType(Books.SelectedTab.Tag, Excel.Workbook).Activate()
    End Sub

    Private Sub SheetSelected(ByVal sender As Object, ByVal e As EventArgs)
        Dim tabs = CType(sender, TabControl)
        If _building OrElse tabs.SelectedTab Is Nothing Then Return
        tabs.SelectedTab.Tag.Activate()
    End Sub

    ' --- File menu ---

    Private Sub OpenFile(ByVal sender As Object, ByVal e As EventArgs)
        Using dlg As New OpenFileDialog With {.Filter = "Workbooks (*.xlsx)|*.xlsx"}
            If dlg.ShowDialog(Me) = DialogResult.OK Then App.Workbooks.Open(dlg.FileName)
        End Using
    End Sub

    Private Sub SaveFile(ByVal sender As Object, ByVal e As EventArgs)
        If App.ActiveWorkbook Is Nothing Then Return
        Using dlg As New SaveFileDialog With {.Filter = "Workbooks (*.xlsx)|*.xlsx", .FileName = App.ActiveWorkbook.Name & ".xlsx"}
            If dlg.ShowDialog(Me) = DialogResult.OK Then App.ActiveWorkbook.SaveAs(dlg.FileName)
        End Using
    End Sub

End Class
