' Stores and reads named default settings on a hidden worksheet inside an Excel workbook, which is
' reached through late binding on Object. Each setter looks up the hidden sheet by HiddenSheetName
' and creates and hides it if the lookup throws. It then writes a label constant in column A and
' the value in column B of a fixed row, from 10 to 14. Each getter never creates the sheet. It
' searches the sheet's cells for a label and reads the cell one column to its right, so the values
' are found by label text and not by row.
Imports PLUSManaged
Imports MarketingEngineering

Partial Public Class Positioning

#Region "Accessors and GUI"

    ''' <summary>
    ''' Return a flag indicating that the use of segmentation was set
    ''' </summary>
    ''' <param name="wb"></param>
    ''' <param name="segs"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetDefaultSegmentationBool(ByRef wb As Object, ByVal segs As Boolean) As Boolean
        Dim worksheet As Object
        Try
            ' Indexing Worksheets by a name that is not in the workbook raises an error, and the
            ' Catch branch treats that error as "sheet missing".
            worksheet = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " + Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As Exception
            ' The sheet is created on demand so the value below always has somewhere to go. It
            ' must get exactly HiddenSheetName, or later getters will not find it and will fall
            ' back to their defaults.
            worksheet = wb.Worksheets.Add
            worksheet.Visible = Microsoft.Office.Interop.Excel.XlSheetVisibility.xlSheetHidden
            worksheet.Name = HiddenSheetName
            Trace.WriteLine("    Hidden worksheet was not found " + Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try
        ' Both branches above either assign a sheet or throw, so this check only matters if the
        ' workbook returns Nothing for the name.
        If (IsNothing(worksheet)) Then
            Return ("")
        End If

        'type the labels in here and set values
        worksheet.Cells(10, 1).Value = DefaultSegmentationBool
        worksheet.Cells(10, 2).Value = segs

        ' On success the caller gets back the same flag it passed in.
        Return segs

    End Function

    ''' <summary>
    ''' Return a flag indicating that the interactive 3D display was set
    ''' </summary>
    ''' <param name="wb"></param>
    ''' <param name="dims"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetDefaultDimInteractive(ByRef wb As Object, ByVal dims As Boolean) As Boolean
        Dim worksheet As Object
        Try
            worksheet = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " + Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As Exception
            worksheet = wb.Worksheets.Add
            worksheet.Visible = Microsoft.Office.Interop.Excel.XlSheetVisibility.xlSheetHidden
            worksheet.Name = HiddenSheetName
            Trace.WriteLine("    Hidden worksheet was not found " + Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try
        If (IsNothing(worksheet)) Then
            Return ("")
        End If

        'type the labels in here and set values
        worksheet.Cells(11, 1).Value = DefaultDimInteractive
        worksheet.Cells(11, 2).Value = dims


        Return dims

    End Function

    ''' <summary>
    ''' Set the default map type
    ''' </summary>
    ''' <param name="wb"></param>
    ''' <param name="maptype"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetDefaultMapType(ByRef wb As Object, ByRef maptype As String) As String
        Dim worksheet As Object
        Try
            worksheet = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " + Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As Exception
            worksheet = wb.Worksheets.Add
            worksheet.Visible = Microsoft.Office.Interop.Excel.XlSheetVisibility.xlSheetHidden
            worksheet.Name = HiddenSheetName
            Trace.WriteLine("    Hidden worksheet was not found " + Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try
        If (IsNothing(worksheet)) Then
            Return ""
        End If

        'type the labels in here and set values
        worksheet.Cells(12, 1).Value = DefaultMapType
        worksheet.Cells(12, 2).Value = maptype

        ' Whatever map type was written, the function result here is Nothing, so callers cannot
        ' read the stored value back from the return.
        Return Nothing

    End Function

    ''' <summary>
    ''' Set the default value for minimum preference variance.
    ''' </summary>
    ''' <param name="wb"></param>
    ''' <param name="minPrefVar"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetDefaultMinPrefVar(ByRef wb As Object, ByVal minPrefVar As Double) As String
        Dim worksheet As Object
        ' The result is assigned through the function name before any sheet access, and that
        ' string is what the final line returns. For example, 0.25 gives "0.25", though CStr uses
        ' the current culture, so some locales produce "0,25".
        SetDefaultMinPrefVar = CStr(minPrefVar)
        Try
            worksheet = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " + Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As Exception
            worksheet = wb.Worksheets.Add
            worksheet.Visible = Microsoft.Office.Interop.Excel.XlSheetVisibility.xlSheetHidden
            worksheet.Name = HiddenSheetName
            Trace.WriteLine("    Hidden worksheet was not found " + Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try
        If (IsNothing(worksheet)) Then
            Return ""
        End If

        'type the labels in here and set values
        worksheet.Cells(13, 1).Value = DefaultMinPrefVar
        ' The Double is written as a number, so the cell keeps its numeric value rather than the
        ' string returned to the caller.
        worksheet.Cells(13, 2).Value = minPrefVar

        Return SetDefaultMinPrefVar

    End Function

    ''' <summary>
    ''' Set the default value for minimum attribute variance.
    ''' </summary>
    ''' <param name="wb"></param>
    ''' <param name="minAttrVar"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetDefaultMinAttrVar(ByRef wb As Object, ByVal minAttrVar As Double) As String
        Dim worksheet As Object
        ' This mirrors SetDefaultMinPrefVar. The culture-formatted string of the value is the
        ' result, and it is stored in row 14.
        SetDefaultMinAttrVar = CStr(minAttrVar)
        Try
            worksheet = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " + Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As Exception
            worksheet = wb.Worksheets.Add
            worksheet.Visible = Microsoft.Office.Interop.Excel.XlSheetVisibility.xlSheetHidden
            worksheet.Name = HiddenSheetName
            Trace.WriteLine("    Hidden worksheet was not found " + Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try
        If (IsNothing(worksheet)) Then
            Return ""
        End If

        'type the labels in here and set values
        worksheet.Cells(14, 1).Value = DefaultMinAttrVar
        worksheet.Cells(14, 2).Value = minAttrVar

        Return SetDefaultMinAttrVar

    End Function

    ''' <summary>
    ''' Return the label of the default perceptual range 
    ''' </summary>
    Public Function GetDefaultPerceptualRange(ByRef wb As Object) As String
        ' The sheet starts as Nothing because getters do not create it. A failed lookup leaves it
        ' Nothing, and the check below then returns an empty string.
        Dim worksheet As Object = Nothing
        Dim rangename As Object
        Try
            worksheet = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " + Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As Exception
            Trace.WriteLine("    Hidden worksheet was not found " + Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try

        If (IsNothing(worksheet)) Then
            Return ""
        End If
        Try
            ' Excel's Find returns Nothing when no cell holds the label. Calling Offset on that
            ' raises an error, which the Catch turns into an empty string. When the label is
            ' found, the value is read from the cell to its right.
            rangename = worksheet.Cells.Find(DefaultPerceptualRange).Offset(0, 1)
            ' The cell value is converted to String late-bound, so a numeric cell comes back as
            ' its text form.
            GetDefaultPerceptualRange = rangename.Value
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Return the label of the default preference range 
    ''' </summary>
    Public Function GetDefaultPreferenceRange(ByRef wb As Object) As String
        Dim worksheet As Object = Nothing
        Dim rangename As Object

        Try
            worksheet = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " + Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As Exception
            Trace.WriteLine("    Hidden worksheet was not found " + Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try

        If (IsNothing(worksheet)) Then
            Return ""
        End If

        Try
            ' The lookup works the same way as for the perceptual range, but keyed on the
            ' DefaultPreferenceRange label.
            rangename = worksheet.Cells.Find(DefaultPreferenceRange).Offset(0, 1)
            GetDefaultPreferenceRange = rangename.Value
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Return the label of the default segmentation range 
    ''' </summary>
    Public Function GetDefaultSegmentationRange(ByRef wb As Object) As String
        Dim worksheet As Object = Nothing
        Dim rangename As Object

        Try
            worksheet = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " + Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As Exception
            Trace.WriteLine("    Hidden worksheet was not found " + Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try

        If (IsNothing(worksheet)) Then
            Return ""
        End If

        Try
            ' The lookup works the same way again, keyed on the DefaultSegmentationRange label. It
            ' does not depend on the Boolean stored in row 10 by SetDefaultSegmentationBool.
            rangename = worksheet.Cells.Find(DefaultSegmentationRange).Offset(0, 1)
            GetDefaultSegmentationRange = rangename.Value
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Reads the value saved by SetDefaultMapType. Unlike the range getters, it falls back to
    ''' maptypePerceptual rather than an empty string.
    ''' </summary>
    Public Function GetDefaultMapType(ByRef wb As Object) As String
        Dim worksheet As Object = Nothing
        Dim rangename As Object

        Try
            worksheet = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " + Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As Exception
            Trace.WriteLine("    Hidden worksheet was not found " + Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try

        If (IsNothing(worksheet)) Then
            ' A missing hidden sheet yields the perceptual map type, so a fresh workbook has a
            ' usable map type before any setter runs.
            Return maptypePerceptual
        End If

        Try
            rangename = worksheet.Cells.Find(DefaultMapType).Offset(0, 1)
            GetDefaultMapType = rangename.Value
        Catch ex As Exception
            ' A missing label, for example when the sheet exists but row 12 was never written,
            ' also yields maptypePerceptual.
            Return maptypePerceptual
        End Try
    End Function


#End Region

End Class
