' Holds the Excel-facing part of the Cluster class. It declares native entry points for factor and
' cluster analysis, plus Win32 and COM helpers for checking the message queue and waiting. It also
' provides helpers that let the user pick the active workbook and that write a DataScreening
' result back onto a worksheet as a titled grid. Default settings are kept in a hidden worksheet
' as label/value pairs in fixed rows, and each SetDefault method finds or creates that sheet
' before writing. Option Strict Off allows the late-bound calls made on the Object-typed workbook
' and worksheet arguments.
Option Strict Off
Option Explicit On

Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices
Imports ME4XL.Utils


Partial Public Class Cluster
    Public ClassId As String
    ''' <summary>
    ''' Each SetDefault method looks up a hidden sheet by this name, or creates it, and uses it as a
    ''' settings store: the label goes in column 1 and the value in column 2 of a fixed row.
    ''' </summary>
    Private Const HiddenSheetName As String = "clust_me_hidden"
    ''' <summary>
    ''' These strings serve as the row labels written into column 1 of the hidden sheet, or as the
    ''' range names handed to FormatGrid by RecreateData.
    ''' </summary>
    Private Const DefaultSegmentationRange As String = "Segmentation Data"
    Private Const DefaultDiscriminationRange As String = "Discrimination Data"
    Private Const DefaultUseDiscrimination As String = "Use Discrimination?"
    Private Const RowLabelsColumn As String = "ID present?"
    Private Const DefaultClusterType As String = "Cluster Type"
    Private Const DefaultHighlighting As String = "Highlighting"
    Private Const DefaultDataTransformation As String = "Data Transformation"
    Private Const DefaultNumClusters As String = "Number of Clusters"
    Private Const DefaultClassifyTotalsMatrix As String = "Classification Totals"
    Private Const DefaultClassifyCProjMatrix As String = "Classification CProj"
    Private Const DefaultMaxClusters As String = "Max Clusters"
    Private Const DefaultStartClusters As String = "Start Clusters"
    Private Const DefaultModelCriterion As String = "Model Criterion"
    Private Const DefaultUseMaxClusters As String = "Use Max Clusters?"
    Private Const DefaultUseStartClusters As String = "Use Start Clusters?"

    Private Const __maxclust As Integer = 15

    ''' <summary>
    ''' These are Excel palette ColorIndex values, which index into the workbook's colour palette;
    ''' they are not RGB numbers.
    ''' </summary>
    Private Const colorIndexPaleYellow As Integer = 36
    Private Const colorIndexBrightYellow As Integer = 6
    Private Const colorIndexRed As Integer = 3
    Private Const colorIndexGreen As Integer = 10
    Private Const colorTemplateHeadings As Integer = 15
    Private Const colorTemplateTitle As Integer = 41
    Private Const colorIndexOtherGrey As Integer = 16
    Private Const color50percentGrey As Integer = 48

    ''' <summary>
    ''' This COM wait blocks on the given handles while still dispatching COM calls and window
    ''' messages, and lpdwindex receives the index of the handle that was signalled.
    ''' </summary>
    <DllImport("ole32.dll", EntryPoint:="CoWaitForMultipleHandles")> _
    Public Shared Function CoWaitForMultipleHandles( _
        ByVal dwFlags As Integer, _
        ByVal dwTimeout As Integer, _
        ByVal cHandles As Integer, _
        ByVal pHandles() As IntPtr, _
        ByRef lpdwindex As Integer) As Integer
    End Function

    ''' <summary>
    ''' Suppressing the security check skips the stack walk on each call, which is relevant because
    ''' _AppIsIdle can be polled repeatedly.
    ''' </summary>
    <System.Security.SuppressUnmanagedCodeSecurity()> _
    Public Declare Function PeekMessage Lib "User32.dll" Alias "PeekMessageA" _
    (ByRef msg As MessageStruct, _
    ByVal hWnd As IntPtr, _
    ByVal messageFilterMin As Int32, _
    ByVal messageFilterMax As Int32, _
    ByVal flags As Int32) _
    As Int32

    ''' <summary>
    ''' Cdecl matches the native export, so the caller cleans up the stack. The ByRef arguments are
    ''' passed as pointers, so native code can write results such as ret back into them.
    ''' </summary>
    <DllImport("factor.dll", EntryPoint:="factor", CallingConvention:=CallingConvention.Cdecl)> _
    Private Shared Function FACTOR( _
        ByRef ret As Long, _
        ByVal infile1 As String, _
        ByVal infile2 As String, _
        ByVal outfile As String, _
        ByVal diagfile As String, _
        ByRef ns As Long, _
        ByRef np As Long, _
        ByRef nc As Long) As Long
    End Function

    ''' <summary>
    ''' String arguments go to the native wrapper as text. The ByRef numeric arguments are passed by
    ''' pointer, so values such as ret and errLevel can come back to the caller after the call.
    ''' </summary>
    <DllImport("mnlwrapper.dll", EntryPoint:="clust", CallingConvention:=CallingConvention.Cdecl)> _
    Private Shared Function CLUST( _
        ByRef ret As Long, _
        ByRef errLevel As Long, _
        ByVal tempstr As String, _
        ByVal discfile As String, _
        ByVal outfn As String, _
        ByVal diafn As String, _
        ByRef nrows As Long, _
        ByRef ncols As Long, _
        ByRef nclust As Long, _
        ByRef standardize As Long, _
        ByRef kmeans As Long, _
        ByRef discrimination As Long, _
        ByRef IDpresent As Long, _
        ByRef significance As Long, _
        ByRef nfactor As Long, _
        ByVal fact_fn As String, _
        ByVal ClassID As String, _
        ByVal logFile As String) As Long
    End Function

    Protected Function _AppIsIdle() As Boolean
        Dim NullStruct As New MessageStruct()

        ' With a null window, a 0..0 filter range and flags 0, PeekMessage inspects any message
        ' for this thread without removing it. It returns zero when the queue is empty, so True
        ' means no input is waiting.
        Return ((PeekMessage(NullStruct, IntPtr.Zero, 0, 0, 0)) = 0)
    End Function

    Public Shared Sub GetClassificationWB(ByRef xlapp As Microsoft.Office.Interop.Excel.Application)
        'make this a "static" method
        Dim wbindex As Integer
        Dim WorkbookName As String
        Dim frmClassChooser As New frmClassifyChooser
        frmClassChooser.xlApp = xlapp

        ' Excel's Workbooks collection is 1-based, but the list box is 0-based, so list entry i
        ' stands for workbook i+1.
        For wbindex = 1 To xlapp.Workbooks.Count
            Trace.WriteLine(xlapp.Workbooks(wbindex).Name)
            frmClassChooser.lstWorkbooks.Items.Add(xlapp.Workbooks(wbindex).Name)
        Next

        ' Preselecting the first entry ensures there is a selection to read once the dialog
        ' closes.
        frmClassChooser.lstWorkbooks.SelectedIndex = 0

        frmClassChooser.ShowDialog()
        wbindex = frmClassChooser.lstWorkbooks.SelectedIndex
        WorkbookName = CStr(frmClassChooser.lstWorkbooks.SelectedItem)
        frmClassChooser.Dispose()

        ' This converts the zero-based list index back to Excel's 1-based index. For example,
        ' choosing the third entry gives SelectedIndex 2, which activates Workbooks(3).
        xlapp.Workbooks(wbindex + 1).Activate()

    End Sub

    ''' <summary>
    ''' FormatGrid first lays out a titled grid at startCol, then the values, column titles and row
    ''' titles are written into it. Column titles go on row 4, data starts at row 5 one column right
    ''' of startCol, and row titles go in column startCol.
    ''' </summary>
    Private Sub RecreateData(ByRef dataDS As DataScreening, ByRef wks As Object, ByVal startCol As Integer, ByVal type As enClustData)
        Dim colIndex, index As Integer
        Dim rng As Excel.Range

        Select Case type
            Case enClustData.Segmentation
                ' OutData is zero-based, so each upper bound plus 1 gives the row and column
                ' counts that FormatGrid receives.
                FormatGrid(wks, 2, startCol, dataDS.OutData.GetUpperBound(0) + 1, dataDS.OutData.GetUpperBound(1) + 1, DefaultSegmentationRange, "Data used for segmentation", 0, "Observations", "Variables")
            Case enClustData.Discrimination
                FormatGrid(wks, 2, startCol, dataDS.OutData.GetUpperBound(0) + 1, dataDS.OutData.GetUpperBound(1) + 1, DefaultDiscriminationRange, "Data used for discrimination", 0, "Observations", "Variables")
        End Select

        ' For example, a 10 x 3 OutData has bounds 9 and 2, so the target spans rows 5 to 14 and
        ' columns startCol+1 to startCol+3, matching the array's shape exactly.
        rng = wks.Range(wks.Cells(5, startCol + 1), wks.Cells(5 + dataDS.OutData.GetUpperBound(0), startCol + 1 + dataDS.OutData.GetUpperBound(1)))
        ' Assigning the whole 2-D array writes every cell in a single interop call rather than one
        ' call per cell.
        rng.Value = dataDS.OutData

        rng = wks.Range(wks.Cells(4, startCol + 1), wks.Cells(4, startCol + 1 + dataDS.OutData.GetUpperBound(1)))
        ' ColumnTitles and RowTitles are read at index+1, so they are treated as 1-based while
        ' OutData is 0-based.
        Dim titles(dataDS.OutData.GetUpperBound(1)) As String
        For colIndex = 0 To dataDS.OutData.GetUpperBound(1)
            titles(colIndex) = dataDS.ColumnTitles(colIndex + 1)
        Next
        rng.Value = titles

        ' Row titles are written one cell at a time down column startCol, starting at row 5 so
        ' they line up with the data rows.
        For index = 0 To dataDS.OutData.GetUpperBound(0)
            wks.Cells(5 + index, startCol).Value = dataDS.RowTitles(index + 1)
        Next
    End Sub

    ''' <summary>
    ''' Stores the default number of clusters in row 9 of the hidden sheet, with the value in column
    ''' 2. Every path returns an empty string.
    ''' </summary>
    Public Function SetDefaultNumClust(ByRef wb As Object, ByVal numClust As Integer) As String
        Dim wks As Object
        Dim ErrorString As String = String.Empty

        ' Looking up a sheet name that does not exist throws, so the Catch branch is the creation
        ' path. It adds a sheet, hides it and names it, so later calls find it instead of creating
        ' another.
        Try
            wks = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()

        Catch excep As Exception
            wks = wb.Worksheets.Add
            wks.Visible = Excel.XlSheetVisibility.xlSheetHidden
            wks.Name = HiddenSheetName

            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try

        ' If no sheet was obtained, the method returns without writing anything.
        If IsNothing(wks) Then
            Return ""
        End If

        wks.Cells(9, 1).Value = DefaultNumClusters
        wks.Cells(9, 2).Value = numClust

        Return ErrorString
    End Function

    ''' <summary>
    ''' Uses the same find-or-create pattern as SetDefaultNumClust and stores the maximum cluster
    ''' count in row 12.
    ''' </summary>
    Public Function SetDefaultMaxClust(ByRef wb As Object, ByVal numClust As Integer) As String
        Dim wks As Object
        Dim ErrorString As String = String.Empty

        Try
            wks = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()

        Catch excep As Exception
            wks = wb.Worksheets.Add
            wks.Visible = Excel.XlSheetVisibility.xlSheetHidden
            wks.Name = HiddenSheetName

            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try

        If IsNothing(wks) Then
            Return ""
        End If

        wks.Cells(12, 1).Value = DefaultMaxClusters
        wks.Cells(12, 2).Value = numClust

        Return ErrorString
    End Function

    ''' <summary>
    ''' Uses the same find-or-create pattern and stores the start cluster count in row 13.
    ''' </summary>
    Public Function SetDefaultStartClust(ByRef wb As Object, ByVal numClust As Integer) As String
        Dim wks As Object
        Dim ErrorString As String = String.Empty

        Try
            wks = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()

        Catch excep As Exception
            wks = wb.Worksheets.Add
            wks.Visible = Excel.XlSheetVisibility.xlSheetHidden
            wks.Name = HiddenSheetName

            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try

        If IsNothing(wks) Then
            Return ""
        End If

        wks.Cells(13, 1).Value = DefaultStartClusters
        wks.Cells(13, 2).Value = numClust

        Return ErrorString
    End Function

    ''' <summary>
    ''' Uses the same find-or-create pattern and stores the model criterion as a plain integer in
    ''' row 14. Any meaning of that integer is left to whatever code reads the cell.
    ''' </summary>
    Public Function SetDefaultModelCriterion(ByRef wb As Object, ByVal model As Integer) As String
        Dim wks As Object
        Dim ErrorString As String = String.Empty

        Try
            wks = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()

        Catch excep As Exception
            wks = wb.Worksheets.Add
            wks.Visible = Excel.XlSheetVisibility.xlSheetHidden
            wks.Name = HiddenSheetName

            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try

        If IsNothing(wks) Then
            Return ""
        End If

        wks.Cells(14, 1).Value = DefaultModelCriterion
        wks.Cells(14, 2).Value = model

        Return ErrorString
    End Function

    ''' <summary>
    ''' Uses the same find-or-create pattern and stores the flag in row 16, the value of the
    ''' constant used as the row index, with its label in column 1.
    ''' </summary>
    Public Function SetDefaultUseStartClust(ByRef wb As Object, ByVal useClust As Boolean) As String
        Dim wks As Object
        Dim ErrorString As String = String.Empty

        Try
            wks = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()

        Catch excep As Exception
            wks = wb.Worksheets.Add
            wks.Visible = Excel.XlSheetVisibility.xlSheetHidden
            wks.Name = HiddenSheetName

            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try

        If IsNothing(wks) Then
            Return ""
        End If

        wks.Cells(colorIndexOtherGrey, 1).Value = DefaultUseStartClusters

        ' Writing 1 or 0 instead of True or False keeps the cell numeric, in the same form as the
        ' other settings rows.
        If useClust Then
            wks.Cells(colorIndexOtherGrey, 2).Value = 1
            Trace.WriteLine("    Using Start clusters in LC")
        Else
            wks.Cells(colorIndexOtherGrey, 2).Value = 0
            Trace.WriteLine("    Not using Start Clusters in LC")
        End If

        Trace.Flush()

        Return ErrorString
    End Function

End Class
