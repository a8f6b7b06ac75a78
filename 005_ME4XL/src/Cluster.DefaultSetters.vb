Imports Microsoft.Office.Interop

Partial Public Class Cluster

    ''' <summary>
    ''' Want to know whether should use max number of clusters
    ''' </summary>
    ''' <param name="useClust">Using max number of clusters </param>
    ''' <param name="wb">Original workbook</param>
    ''' <returns>Empty string</returns>
    Public Function SetDefaultUseMaxClust(ByRef wb As Object, ByVal useClust As Boolean) As String
        Dim hidden As Object
        Dim cl As String = String.Empty
        Try
            ' Looking up a missing sheet by name throws, so the Catch below is the path that
            ' creates the sheet on first use.
            hidden = wb.Worksheets(HiddenSheetName)
            ' The timestamp uses 24-hour time with ten-thousandths of a second, for example
            ' 14:05:03:1234.
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As Exception
            ' add a new worksheet 
            hidden = wb.Worksheets.Add()
            ' The sheet is hidden and renamed right after being added, so later calls find it by
            ' name instead of adding another sheet.
            hidden.Visible = Excel.XlSheetVisibility.xlSheetHidden
            hidden.Name = HiddenSheetName
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try
        ' Nothing is written when no sheet could be obtained; callers then get an empty string.
        If IsNothing(hidden) Then Return ""

        'label of the max clusters setting
        hidden.Cells(15, 1).Value = DefaultUseMaxClusters

        'put in other data
        If useClust Then
            ' The flag is stored as 1 or 0, not as TRUE or FALSE.
            hidden.Cells(15, 2).Value = 1
            Trace.WriteLine("    Using Max Cluster for LC")
        Else
            hidden.Cells(15, 2).Value = 0
            Trace.WriteLine("    Not using Max Cluster for LC")
        End If
        Trace.Flush()
        ' This setter always returns an empty string, whatever flag was stored.
        Return cl
    End Function

    '4. This function is used to fill in the segmentation range of the input data to me4xl
    '   Whether the respondant IDs will be included is NOT established here
    Public Function SetDefaultSegmentationRange(ByRef wb As Object, ByRef range As Object) As String
        Dim hidden As Object
        Dim cl As String = String.Empty
        Try
            hidden = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As Exception
            ' add a new worksheet 
            hidden = wb.Worksheets.Add()
            hidden.Visible = Excel.XlSheetVisibility.xlSheetHidden
            hidden.Name = HiddenSheetName
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try
        If IsNothing(hidden) Then Return ""

        hidden.Cells(2, 1).Value = DefaultSegmentationRange
        ' The leading apostrophe makes Excel keep the text as a string instead of reading it as a
        ' reference. The sheet name is quoted so names with spaces still work. For sheet Data and
        ' range A1:C10, the cell shows 'Data'!$A$1:$C$10.
        hidden.Cells(2, 2).Value = "''" & range.Worksheet.Name & "'!" & range.Address

        Return cl
    End Function

    '5. This function is used to fill in the discrimination range of me4xl
    Public Function SetDefaultDiscriminationRange(ByRef wb As Object, ByRef range As Object) As String
        Dim hidden As Object
        Dim cl As String = ""
        Try
            hidden = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As Exception
            ' add a new worksheet 
            hidden = wb.Worksheets.Add()
            hidden.Visible = Excel.XlSheetVisibility.xlSheetHidden
            hidden.Name = HiddenSheetName
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try
        If IsNothing(hidden) Then Return ""

        hidden.Cells(3, 1).Value = DefaultDiscriminationRange
        ' This uses the same text form as the segmentation range, with the apostrophe prefix and a
        ' quoted sheet name.
        hidden.Cells(3, 2).Value = "''" & range.Worksheet.Name & "'!" & range.Address


        Return cl
    End Function

    '7. This function is used to fill in the cluster type
    Public Function SetDefaultClusterType(ByRef wb As Object, ByRef clusttype As String) As String
        Dim hidden As Object
        Try
            hidden = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As Exception
            ' add a new worksheet 
            hidden = wb.Worksheets.Add()
            hidden.Visible = Excel.XlSheetVisibility.xlSheetHidden
            hidden.Name = HiddenSheetName
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try
        If IsNothing(hidden) Then Return ""

        hidden.Cells(5, 1).Value = DefaultClusterType
        hidden.Cells(5, 2).Value = clusttype

        ' This returns the value just stored, or an empty string when no sheet was obtained.
        Return clusttype
    End Function

    '8. This function is used to fill in the highlight type
    Public Function SetDefaultHighlighting(ByRef wb As Object, ByRef highlighting As String) As String
        Dim hidden As Object
        Try
            hidden = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As Exception
            ' add a new worksheet 
            hidden = wb.Worksheets.Add()
            hidden.Visible = Excel.XlSheetVisibility.xlSheetHidden
            hidden.Name = HiddenSheetName
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try
        If IsNothing(hidden) Then Return ""

        hidden.Cells(6, 1).Value = DefaultHighlighting
        hidden.Cells(6, 2).Value = highlighting

        Return highlighting
    End Function

    '17. This function is used to fill in the data transformation type
    Public Function SetDefaultDataTransformation(ByRef wb As Object, ByRef transformation As String) As String
        Dim hidden As Object
        Try
            hidden = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As Exception
            ' add a new worksheet 
            hidden = wb.Worksheets.Add()
            hidden.Visible = Excel.XlSheetVisibility.xlSheetHidden
            hidden.Name = HiddenSheetName
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try
        If IsNothing(hidden) Then Return ""

        hidden.Cells(7, 1).Value = DefaultDataTransformation
        hidden.Cells(7, 2).Value = transformation

        Return transformation
    End Function

    '18. This function is used to indicate the if the IDs exist
    Public Function SetDefaultIDPresent(ByRef wb As Object, ByVal present As Boolean) As String
        Dim hidden As Object
        Dim cl As Object = String.Empty
        Try
            hidden = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As Exception
            ' add a new worksheet 
            hidden = wb.Worksheets.Add()
            hidden.Visible = Excel.XlSheetVisibility.xlSheetHidden
            hidden.Name = HiddenSheetName
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try
        If IsNothing(hidden) Then Return ""

        ' The flag is stored as 1 or 0 in row 4.
        hidden.Cells(4, 1).Value = RowLabelsColumn
        If present Then
            hidden.Cells(4, 2).Value = 1
        Else
            hidden.Cells(4, 2).Value = 0
        End If

        ' The return value is always an empty string, held in an Object variable.
        Return cl
    End Function
   
End Class
