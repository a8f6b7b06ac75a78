Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Positioning

    ''' <summary>
    ''' This method creates (or switches to) the hidden worksheet and puts the string "Perceptual Data" in 2,1.  
    ''' It then copies the sheet-qualified address of the passed range into cell 2,2 on that sheet.
    ''' </summary>
    ''' <param name="wb">Workbook on which to put data (the original workbook)</param>
    ''' <param name="range">Range object to get address from</param>
    ''' <returns>Nothing if all is well, an empty string if the hidden worksheet is unavailable</returns>
    Public Function SetDefaultPerceptualRange(ByRef wb As Object, ByRef range As Object) As String

        Dim hidwks As Object = Nothing
        Dim errorString As String = Nothing

        'switch to or create hidden worksheet 
        Try
            ' Any failure of this lookup is taken to mean the sheet is missing, whatever the real
            ' cause. The catch block then tries to create the sheet.
            hidwks = wb.Worksheets(HiddenSheetName)
            ' Times are 24-hour with four fraction digits, for example 9:05:07:1234. Flushing
            ' right away keeps the log line even if a later Excel call fails.
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As System.Exception
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
            ' The new sheet is inserted next to the active sheet. If Add or the rename fails, the
            ' exception leaves this method, so the caller gets an exception rather than the
            ' empty-string return.
            hidwks = wb.Worksheets.Add
            hidwks.Name = HiddenSheetName
            ' Hiding happens only when the sheet is created. A sheet that already exists keeps
            ' whatever visibility the user gave it.
            hidwks.Visible = Excel.XlSheetVisibility.xlSheetHidden
        End Try

        'add label and value for Perceptual Data range back to the hidden worksheet
        If IsNothing(hidwks) Then
            ' An empty string here means "no sheet", unlike the Nothing returned on success.
            ' Callers must tell "" and Nothing apart rather than test for an empty result.
            Return ""
        End If

        hidwks.Cells(2, 1).Value = DefaultPerceptualRange
        ' The leading apostrophe is Excel's text prefix, so the address is stored as text, not as
        ' a formula or number. The inner quotes around the sheet name keep names with spaces
        ' valid. Example: sheet "My Data", address $A$1:$D$10 gives 'My Data'!$A$1:$D$10.
        hidwks.Cells(2, 2).Value = "''" & range.Worksheet.Name & "'!" & range.Address

        ' errorString is never assigned, so a successful write always returns Nothing.
        Return errorString

    End Function

    ''' <summary>
    ''' This method creates (or switches to) the hidden worksheet and puts the string "Preference Data" in 3,1.  
    ''' It then copies the sheet-qualified address of the passed range into cell 3,2 on that sheet.
    ''' </summary>
    ''' <param name="wb">Workbook on which to put data (the original workbook)</param>
    ''' <param name="range">Range object to get address from</param>
    ''' <returns>Nothing if all is well, an empty string if the hidden worksheet is unavailable</returns>
    Public Function SetDefaultPreferenceRange(ByRef wb As Object, ByRef range As Object) As String

        Dim hidwks As Object = Nothing
        Dim errorString As String = Nothing

        'switch to or create hidden worksheet 
        Try
            hidwks = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As System.Exception
            hidwks = wb.Worksheets.Add
            hidwks.Visible = Excel.XlSheetVisibility.xlSheetHidden
            hidwks.Name = HiddenSheetName
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try

        'add label and value for Preference Data range back to the hidden worksheet
        If IsNothing(hidwks) Then
            Return ""
        End If

        hidwks.Cells(3, 1).Value = DefaultPreferenceRange
        ' Same text-prefixed, sheet-quoted format as the perceptual range, stored in row 3.
        hidwks.Cells(3, 2).Value = "''" & range.Worksheet.Name & "'!" & range.Address

        Return errorString

    End Function

    ''' <summary>
    ''' This method creates (or switches to) the hidden worksheet and puts the string "Segment Membership Data" in 4,1.  
    ''' It then copies the sheet-qualified address of the passed range into cell 4,2 on that sheet.
    ''' </summary>
    ''' <param name="wb">Workbook on which to put data (the original workbook)</param>
    ''' <param name="range">Range object to get address from</param>
    ''' <returns>Nothing if all is well, an empty string if the hidden worksheet is unavailable</returns>
    Public Function SetDefaultSegmentationRange(ByRef wb As Object, ByRef range As Object) As String

        Dim hidwks As Object = Nothing
        Dim errorString As String = Nothing

        'switch to or create hidden worksheet 
        Try
            hidwks = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As System.Exception
            hidwks = wb.Worksheets.Add
            hidwks.Visible = Excel.XlSheetVisibility.xlSheetHidden
            hidwks.Name = HiddenSheetName
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try

        'add label and value for Segment Membership Data range back to the hidden worksheet
        If IsNothing(hidwks) Then
            Return ""
        End If

        hidwks.Cells(4, 1).Value = DefaultSegmentationRange
        ' Same text-prefixed, sheet-quoted format as the perceptual range, stored in row 4.
        hidwks.Cells(4, 2).Value = "''" & range.Worksheet.Name & "'!" & range.Address

        Return errorString

    End Function

    ''' <summary>
    ''' This method creates (or switches to) the hidden worksheet and sets the DefaultDimType label and value in row 5.
    ''' </summary>
    ''' <param name="wb">Workbook on which to put data (the original workbook)</param>
    ''' <param name="dims">#dims requested</param>
    ''' <returns>Nothing if all is well, an empty string if the hidden worksheet is unavailable</returns>
    Public Function SetDefaultDimType(ByRef wb As Object, ByVal dims As Integer) As String

        Dim hidwks As Object = Nothing
        Dim errorString As String = Nothing

        'switch to or create hidden worksheet 
        Try
            hidwks = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As System.Exception
            hidwks = wb.Worksheets.Add
            hidwks.Visible = Excel.XlSheetVisibility.xlSheetHidden
            hidwks.Name = HiddenSheetName
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try

        'add label and value for # of dimensions back to the hidden worksheet
        If IsNothing(hidwks) Then
            Return ""
        End If

        hidwks.Cells(5, 1).Value = DefaultDimType
        ' Stored as a plain number, overwriting any earlier value in row 5.
        hidwks.Cells(5, 2).Value = dims

        Return errorString

    End Function

    ''' <summary>
    ''' This method creates (or switches to) the hidden worksheet and puts the string "Max. Ideal Point Iterations" in 6,1.  
    ''' It then copies the iterations value into cell 6,2 on that sheet.
    ''' </summary>
    ''' <param name="wb">Workbook on which to put data (the original workbook)</param>
    ''' <param name="iterations">max. ideal point iterations requested</param>
    ''' <returns>Nothing if all is well, an empty string if the hidden worksheet is unavailable</returns>
    Public Function SetDefaultIdealPointIterations(ByRef wb As Object, ByVal iterations As Integer) As String

        Dim hidwks As Object = Nothing
        Dim errorString As String = Nothing

        'switch to or create hidden worksheet 
        Try
            hidwks = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As System.Exception
            hidwks = wb.Worksheets.Add
            hidwks.Visible = Excel.XlSheetVisibility.xlSheetHidden
            hidwks.Name = HiddenSheetName
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try

        'add label and value for ideal point iterations back to the hidden worksheet
        If IsNothing(hidwks) Then
            Return ""
        End If

        hidwks.Cells(6, 1).Value = DefaultIterations
        hidwks.Cells(6, 2).Value = iterations

        Return errorString

    End Function

    ''' <summary>
    ''' This method creates (or switches to) the hidden worksheet and puts the string "Ideal Point Tolerance" in 7,1.  
    ''' It then copies the tolerance value into cell 7,2 on that sheet.
    ''' </summary>
    ''' <param name="wb">Workbook on which to put data (the original workbook)</param>
    ''' <param name="tol">ideal point tolerance requested</param>
    ''' <returns>Nothing if all is well, an empty string if the hidden worksheet is unavailable</returns>
    Public Function SetDefaultIdealPointTolerance(ByRef wb As Object, ByVal tol As Double) As String

        Dim hidwks As Object = Nothing
        Dim errorString As String = Nothing

        'switch to or create hidden worksheet 
        Try
            hidwks = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As System.Exception
            hidwks = wb.Worksheets.Add
            hidwks.Visible = Excel.XlSheetVisibility.xlSheetHidden
            hidwks.Name = HiddenSheetName
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try

        'add label and value for ideal point tolerance back to the hidden worksheet
        If IsNothing(hidwks) Then
            Return ""
        End If

        hidwks.Cells(7, 1).Value = DefaultTolerance
        ' The tolerance is written as a number, so Excel's cell number format decides how it is
        ' shown. The stored value is unchanged.
        hidwks.Cells(7, 2).Value = tol

        Return errorString

    End Function

    ''' <summary>
    ''' This method creates (or switches to) the hidden worksheet and puts the string "Ideal Point Starting Seed" in 8,1.  
    ''' It then copies the seed value into cell 8,2 on that sheet.
    ''' </summary>
    ''' <param name="wb">Workbook on which to put data (the original workbook)</param>
    ''' <param name="seed">ideal point starting seed requested</param>
    ''' <returns>Nothing if all is well, an empty string if the hidden worksheet is unavailable</returns>
    Public Function SetDefaultIdealPointSeed(ByRef wb As Object, ByVal seed As Long) As String

        Dim hidwks As Object = Nothing
        Dim errorString As String = Nothing

        'switch to or create hidden worksheet 
        Try
            hidwks = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As System.Exception
            hidwks = wb.Worksheets.Add
            hidwks.Visible = Excel.XlSheetVisibility.xlSheetHidden
            hidwks.Name = HiddenSheetName
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try

        'add label and value for ideal point starting seed back to the hidden worksheet
        If IsNothing(hidwks) Then
            Return ""
        End If

        hidwks.Cells(8, 1).Value = DefaultSeed
        ' The seed is written as a number in row 8, overwriting the previous default.
        hidwks.Cells(8, 2).Value = seed

        Return errorString

    End Function

    ''' <summary>
    ''' This method creates (or switches to) the hidden worksheet and puts the string "Ideal Point # of Starting Seeds" in 9,1.  
    ''' It then copies the seed count value into cell 9,2 on that sheet.
    ''' </summary>
    ''' <param name="wb">Workbook on which to put data (the original workbook)</param>
    ''' <param name="numseeds"># of ideal point starting seeds requested</param>
    ''' <returns>Nothing if all is well, an empty string if the hidden worksheet is unavailable</returns>
    Public Function SetDefaultIdealPointSeedCount(ByRef wb As Object, ByVal numseeds As Long) As String

        Dim hidwks As Object = Nothing
        Dim errorString As String = Nothing

        'switch to or create hidden worksheet 
        Try
            hidwks = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As System.Exception
            hidwks = wb.Worksheets.Add
            hidwks.Visible = Excel.XlSheetVisibility.xlSheetHidden
            hidwks.Name = HiddenSheetName
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try

        'add label and value for # of starting seeds back to the hidden worksheet
        If IsNothing(hidwks) Then
            Return ""
        End If

        hidwks.Cells(9, 1).Value = DefaultSeedCount
        ' The seed count is written as a number in row 9, overwriting the previous default.
        hidwks.Cells(9, 2).Value = numseeds

        Return errorString

    End Function

End Class
