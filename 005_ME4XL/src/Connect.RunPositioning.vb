Option Strict Off
Option Explicit On

Imports System.CodeDom.Compiler
Imports System.IO
Imports Microsoft.Office.Interop

Partial Public Class Connect

    ''' <summary>
    ''' Positioning "Run Analysis". Asks for the map type and the data ranges, computes the map with
    ''' the MDPREF engine (WrapMDPREM) and, for ideal points, the unfolding engine (FixFoldMain), and
    ''' writes the chart data, the maps, the variance charts and the diagnostics into a new workbook.
    ''' Perceptual data has brands in its first row and attributes in its first column; preference
    ''' data has brands in its first row and respondents in its first column.
    ''' </summary>
    Private Sub RunPositioning(ByVal bDemo As Boolean)
        ' pos supplies the defaults stored in the workbook, reads the engine listings and builds
        ' the diagnostics and charts, while the rest of the method takes the user's choices from
        ' frmSetup.
        Dim pos As New Positioning
        Dim frmSetup As New frmPositioningSetup
        Dim wb, wbNew, wks, wksDiag, varchart As Object
        Dim rngData As Object = Nothing, rngPref As Object = Nothing, rngSegs As Object = Nothing
        Dim mvData As New MissingValuesOverride, mvPref As New MissingValuesOverride
        Dim dataDS As New DataScreeningOverride, prefDS As New DataScreeningOverride
        Dim ehlpPath As String = InstallInfo.GetPath(False) & "MExl.chm"
        Dim mapType As String
        Dim bPerceptualData, bPrefData, bIdeal As Boolean
        Dim ns, np, nf, nrw, nrwVector, ierr, len, ipref, ityp, ifLogic As Long
        Dim i, j, k, dimIterations As Integer
        Dim cumulative As Double
        Dim tmpfiles As New TempFileCollection
        Dim theDatFile As String = "", thePrefDatFile As String = "", theInputFile As String = "", theDiagFile As String = ""
        Dim theDiag2File As String = "", theScratch1File As String = "", theScratch2File As String = ""
        Dim swDatFile As StreamWriter = Nothing, swPrefFile As StreamWriter = Nothing
        Dim variance As Array = Nothing, t2means As Array = Nothing, t2Variance As Array = Nothing, t2varExpl As Array = Nothing
        Dim p1xvals As Array = Nothing, p1yvals As Array = Nothing, p1zvals As Array = Nothing
        Dim prefXvals As Array = Nothing, prefYvals As Array = Nothing, prefZvals As Array = Nothing
        ' prefVariance has two slots, indices 0 and 1, which getPositioningDataFromDia2 fills and
        ' AddPrefDiagnosticsForVector reads.
        Dim prefVariance(1) As Array
        Dim obsShares As Array = Nothing, modelShares As Array = Nothing, prefRecovery As Array = Nothing, diagnostics As Array = Nothing
        Dim pSvdOut() As Double
        ' pResults, pRecovery and pModelShares start with one element each and are resized only
        ' when ideal points are fitted, so other maps pass a one-element pResults to
        ' Start3DInterface; pDIndex keeps seven elements.
        Dim pResults(0), pDIndex(6), pRecovery(0), pModelShares(0) As Double
        Dim brandNames() As String = Nothing
        Dim inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture

        Trace.WriteLine("-------------> Start Positioning=" & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        ' When the active workbook fails Utils.ValidWB, nothing is shown and nothing is written.
        wb = applicationObject.ActiveWorkbook
        If Utils.ValidWB(wb) = False Then
            Exit Sub
        End If

        ' The dialog starts from the settings saved with the workbook (template or an earlier run).
        mapType = pos.GetDefaultMapType(wb)
        ' "prefvector" and "prefideal" both select the combined map and differ only in the
        ' preference type; "idealonly" selects the preference map; any other stored value, unknown
        ' ones included, falls back to the perceptual map.
        Select Case mapType
            Case "prefvector", "prefideal"
                frmSetup.rbMapBoth.Checked = True
                If mapType = "prefideal" Then frmSetup.rbPrefTypeIdeal.Checked = True
            Case "idealonly"
                frmSetup.rbMapPreference.Checked = True
            Case Else
                frmSetup.rbMapPerceptual.Checked = True
        End Select
        ' Only a stored 3 selects three dimensions; every other value gives two.
        If pos.GetDefaultDimType(wb) = 3 Then
            frmSetup.rb3dim.Checked = True
        Else
            frmSetup.rb2dim.Checked = True
        End If
        frmSetup.chk3Dinteractive.Checked = pos.GetDefaultDimInteractive(wb)
        frmSetup.chkSegmentationData.Checked = pos.GetDefaultSegmentationBool(wb)
        frmSetup.numIterations.Value = pos.GetDefaultIdealPointIterations(wb)
        frmSetup.numThreshold.Value = pos.GetDefaultIdealPointTolerance(wb)
        frmSetup.numSeed.Value = pos.GetDefaultIdealPointSeed(wb)
        frmSetup.numStartingPoints.Value = pos.GetDefaultIdealPointSeedCount(wb)
        frmSetup.numMinPrefVar.Value = pos.GetDefaultMinPrefVar(wb)
        frmSetup.numMinAttrVar.Value = pos.GetDefaultMinAttrVar(wb)
        ' Cancelling leaves the workbook untouched, since no default has been saved yet.
        If frmSetup.ShowDialog() <> DialogResult.OK Then Exit Sub

        ' The combined map sets both data flags, ideal-point-only sets only bPrefData and
        ' perceptual-only sets only bPerceptualData; bIdeal alone decides whether FixFoldMain
        ' runs.
        bIdeal = frmSetup.rbPrefMapIdeal.Checked Or frmSetup.rbIdealPointOnly.Checked
        bPerceptualData = Not frmSetup.rbIdealPointOnly.Checked
        bPrefData = Not frmSetup.rbPerceptual.Checked
        ' nf, the number of map dimensions, drives the result array sizes, the number of maps and
        ' whether z coordinates are filled.
        nf = IIf(frmSetup.rb3dim.Checked, 3, 2)

        ' With Type 8 the InputBox returns a Range; Cancel returns False, which IsReference rejects.
        If bPerceptualData Then
            rngData = applicationObject.InputBox("Please select the Perceptual Data." & vbCr & vbCr _
                                   & "The first row should contain brand names." & vbCr & vbCr _
                                   & "The first column should contain attribute names.", _
                                   "Positioning Analysis", pos.GetDefaultPerceptualRange(wb), , , ehlpPath, 0, 8)
            If Not IsReference(rngData) Then
                MsgBox("Not a valid range.  Aborting.", MsgBoxStyle.OkOnly, Title:="Marketing Engineering for Excel Error")
                Exit Sub
            End If
        End If
        If bPrefData Then
            rngPref = applicationObject.InputBox("Please select the Preference Data." & vbCr & vbCr _
                                   & "The first row should contain brand names." & vbCr & vbCr _
                                   & "The first column should contain respondent names or IDs.", _
                                   "Positioning Analysis", pos.GetDefaultPreferenceRange(wb), , , ehlpPath, 0, 8)
            If Not IsReference(rngPref) Then
                MsgBox("Not a valid range.  Aborting.", MsgBoxStyle.OkOnly, Title:="Marketing Engineering for Excel Error")
                Exit Sub
            End If
            ' Segment data is asked for only together with preference data; when not asked,
            ' rngSegs stays Nothing, which skips saving its range and reaches Start3DInterface as
            ' Nothing.
            If frmSetup.chkSegmentationData.Enabled And frmSetup.chkSegmentationData.Checked Then
                rngSegs = applicationObject.InputBox("Please select the Segment Membership Data." & vbCr & vbCr _
                                       & "The first row should contain a heading, followed by the segment of each respondent.", _
                                       "Positioning Analysis", pos.GetDefaultSegmentationRange(wb), , , ehlpPath, 0, 8)
                If Not IsReference(rngSegs) Then
                    MsgBox("Not a valid range.  Aborting.", MsgBoxStyle.OkOnly, Title:="Marketing Engineering for Excel Error")
                    Exit Sub
                End If
            End If
        End If
        ' Ranges that were not asked for go in as Nothing; validation runs before anything is
        ' saved, so a rejected range never becomes a stored default.
        If Not pos.CheckInitialData(applicationObject, rngData, rngPref, frmSetup) Then
            Exit Sub
        End If
        If frmSetup.checkSaveRanges.Checked Then
            If bPerceptualData Then pos.SetDefaultPerceptualRange(wb, rngData)
            If bPrefData Then pos.SetDefaultPreferenceRange(wb, rngPref)
            If Not rngSegs Is Nothing Then pos.SetDefaultSegmentationRange(wb, rngSegs)
            pos.Save3DValues(wb, frmSetup)
        End If

        ' Perceptual data: rows are attributes (np), columns brands (ns). Preference data: rows are
        ' respondents (nrw), columns the same brands.
        If bPerceptualData Then
            ' Missing values are imputed first and the result is screened; np and ns come from the
            ' screened matrix rather than the selected cells. Index 0 of the title arrays holds
            ' the entry written before the brand names, so row i of OutData is labelled
            ' RowTitles(i + 1) and brand j is ColumnTitles(j + 1).
            mvData.mvmodel = DataScreening.enModel.PositioningPerceptual
            mvData.ImputeMissingValues(wb, rngData, MissingValues.enLabelsAvailability.LabelsAvailable)
            dataDS.SetInputData(mvData.OutData, mvData.RowTitles, mvData.ColumnTitles)
            dataDS.ScreenData(DataScreening.enModel.PositioningPerceptual)
            np = dataDS.OutData.GetLength(0)
            ns = dataDS.OutData.GetLength(1)
            brandNames = dataDS.ColumnTitles
        End If
        If bPrefData Then
            mvPref.mvmodel = DataScreening.enModel.PositioningPreference
            mvPref.ImputeMissingValues(wb, rngPref, MissingValues.enLabelsAvailability.LabelsAvailable, , mvData)
            prefDS.SetInputData(mvPref.OutData, mvPref.RowTitles, mvPref.ColumnTitles)
            prefDS.ScreenData(DataScreening.enModel.PositioningPreference)
            nrw = prefDS.OutData.GetLength(0)
            ' When perceptual data is present it supplies the brand count and names, and the
            ' preference file below is written with that same ns columns of prefDS.OutData.
            If Not bPerceptualData Then
                ns = prefDS.OutData.GetLength(1)
                brandNames = prefDS.ColumnTitles
            End If
        End If

        Trace.WriteLine("   Demo?  " & bDemo)
        Trace.Flush()
        ' In demo mode the hash of the screened matrix (perceptual if present, otherwise
        ' preference) must match the one kept on the hidden sheet; otherwise the run stops before
        ' any temporary file exists.
        If bDemo Then
            If String.Compare(Licensing.Findhash(If(bPerceptualData, dataDS.OutData, prefDS.OutData)), Licensing.GetDefaultHash(wb, Positioning.HiddenSheetName)) <> 0 Then
                Licensing.MessageBoxCommercialDemo()
                Exit Sub
            End If
        End If

        ' An Exit Sub inside this Try still runs the Finally, so the temporary files are deleted
        ' even when MDPREM reports an error.
        Try
            ' SetTempFiles supplies the file names and the two writers, which start as Nothing;
            ' tmpfiles is the collection the Finally deletes.
            SetTempFiles(tmpfiles, theDatFile, thePrefDatFile, theInputFile, theDiagFile, theDiag2File, theScratch1File, theScratch2File, swDatFile, swPrefFile)
            ' Engine input: tab-separated, brand names first, then one line per attribute
            ' (respondent) with its label and ratings (preferences).
            If bPerceptualData Then
                swDatFile.Write(dataDS.ColumnTitles(0))
                For j = 1 To ns
                    swDatFile.Write(vbTab & dataDS.ColumnTitles(j))
                Next
                swDatFile.WriteLine()
                For i = 0 To np - 1
                    swDatFile.Write(dataDS.RowTitles(i + 1))
                    For j = 0 To ns - 1
                        ' "R" with the invariant culture writes a dot as decimal separator on any
                        ' locale and digits that parse back to the same Double.
                        swDatFile.Write(vbTab & dataDS.OutData(i, j).ToString("R", inv))
                    Next
                    swDatFile.WriteLine()
                Next
            End If
            ' The preference file has no header line; its columns follow the brand order of the
            ' data file.
            If bPrefData Then
                For i = 0 To nrw - 1
                    swPrefFile.Write(prefDS.RowTitles(i + 1))
                    For j = 0 To ns - 1
                        swPrefFile.Write(vbTab & prefDS.OutData(i, j).ToString("R", inv))
                    Next
                    swPrefFile.WriteLine()
                Next
            End If
            ' Both writers are closed here so the engines read complete files; the second Close in
            ' the Finally does nothing on a writer already closed.
            swDatFile.Close()
            swPrefFile.Close()

            ' pSvdOut holds ns + np + 1 values; MDPREM receives it through its first element and
            ' it is later handed to Start3DInterface.
            ReDim pSvdOut(CInt(ns + np))
            If bPerceptualData Then
                ' Preference vectors are fitted by MDPREM; ideal points by FixFoldMain below.
                ipref = IIf(frmSetup.rbPrefMapVector.Checked, 1, 0)
                nrwVector = IIf(ipref = 1, nrw, 0)
                len = 14
                ityp = 1
                ifLogic = 0
                Trace.WriteLine("    Calling MDPREM " & Now.ToString("H:mm:ss:ffff"))
                Trace.Flush()
                WrapMDPREM(ierr, theDatFile, thePrefDatFile, theInputFile, theScratch1File, theScratch2File, theDiagFile, ns, np, nf, len, ipref, nrwVector, ityp, ifLogic, pSvdOut(0), "", ClassId)
                Trace.WriteLine("    MDPREM returned " & ierr & " " & Now.ToString("H:mm:ss:ffff"))
                Trace.Flush()
                ' A nonzero error code stops the run before any workbook is created.
                If ierr <> 0 Then
                    MsgBox("The perceptual map could not be computed (error " & ierr & ").", MsgBoxStyle.Exclamation)
                    Exit Sub
                End If
                ' The point arrays list the brands first and then the attributes, which is why
                ' attribute i is read below at index ns + i - 1.
                pos.getPositioningDataFromDia2(theInputFile, theDiagFile, CInt(np), CInt(nrwVector), variance, t2means, t2Variance, t2varExpl, _
                                               p1xvals, p1yvals, p1zvals, prefXvals, prefYvals, prefZvals, prefVariance)
            End If
            If bIdeal Then
                ' Results: [0] stress, then nf coordinates per ideal point, then per brand. With
                ' perceptual data the brands stay where the MDPREM listing puts them.
                ReDim pResults(CInt(1 + (nrw + ns) * nf)), pRecovery(CInt(nrw)), pModelShares(CInt(ns))
                Trace.WriteLine("    Calling FixFoldMain " & Now.ToString("H:mm:ss:ffff"))
                Trace.Flush()
                ' Iterations, threshold, starting points and seed come straight from the dialog;
                ' the perceptual input file is passed only when perceptual data was read.
                ierr = FixFoldMain(CInt(nrw), CInt(ns), CInt(nf), CInt(frmSetup.numIterations.Value), CDbl(frmSetup.numThreshold.Value), 1, 0, _
                                   CInt(frmSetup.numStartingPoints.Value), CInt(frmSetup.numSeed.Value), thePrefDatFile, theDiag2File, theScratch1File, _
                                   Path.GetTempPath, "", IIf(bPerceptualData, theInputFile, ""), "", pResults(0), pDIndex(0), pRecovery(0), pModelShares(0))
                Trace.WriteLine("    FixFoldMain returned " & ierr & " " & Now.ToString("H:mm:ss:ffff"))
                Trace.Flush()
                ' The listing is parsed inside the Try because the Finally deletes theDiag2File.
                pos.getPositioningDataFromFixFold(applicationObject, theDiag2File, prefDS, CInt(ns), CInt(nrw), CInt(nf), obsShares, modelShares, prefRecovery, diagnostics)
            End If
        Finally
            If Not swDatFile Is Nothing Then swDatFile.Close()
            If Not swPrefFile Is Nothing Then swPrefFile.Close()
            tmpfiles.Delete()
        End Try

        ' Chart data: brands in rows 1..ns (A name, B:D coordinates); attribute k in rows ns+2k-1
        ' (name and tip) and ns+2k (origin); preference vectors in L:N from row ns+2np+1 as an
        ' origin/tip polyline, or ideal points in B:D from row ns+2np+1.
        If Not bPerceptualData Then
            p1xvals = Array.CreateInstance(GetType(Double), CInt(ns))
            p1yvals = Array.CreateInstance(GetType(Double), CInt(ns))
            p1zvals = Array.CreateInstance(GetType(Double), CInt(ns))
            For j = 0 To ns - 1
                p1xvals(j) = pResults(CInt(1 + (nrw + j) * nf))
                p1yvals(j) = pResults(CInt(2 + (nrw + j) * nf))
                If nf > 2 Then p1zvals(j) = pResults(CInt(3 + (nrw + j) * nf))
            Next
        End If
        ' Redrawing is suppressed while the cells are written one at a time.
        applicationObject.ScreenUpdating = False
        wbNew = applicationObject.Workbooks.Add
        wks = wbNew.Worksheets(1)
        wks.Name = "Positioning Chart Data"
        For j = 0 To ns - 1
            wks.Cells(j + 1, 1).Value = brandNames(j + 1)
            wks.Cells(j + 1, 2).Value = p1xvals(j)
            wks.Cells(j + 1, 3).Value = p1yvals(j)
            wks.Cells(j + 1, 4).Value = p1zvals(j)
        Next
        ' Example with ns = 6: attribute 1 has its tip in row 7 and the origin in row 8, attribute
        ' 2 rows 9 and 10, so each attribute is drawn as a segment from the origin.
        For i = 1 To np
            wks.Cells(ns + 2 * i - 1, 1).Value = dataDS.RowTitles(i)
            wks.Cells(ns + 2 * i - 1, 2).Value = p1xvals(ns + i - 1)
            wks.Cells(ns + 2 * i - 1, 3).Value = p1yvals(ns + i - 1)
            wks.Cells(ns + 2 * i - 1, 4).Value = p1zvals(ns + i - 1)
            For k = 2 To 4
                wks.Cells(ns + 2 * i, k).Value = 0
            Next
        Next
        ' Example with ns = 6, np = 4, nrw = 2: rows 15, 17 and 19 of L:N hold zeros and the tips
        ' go in rows 16 and 18, so the series runs origin, tip, origin, tip, origin with nrw + 1
        ' origin rows.
        If nrwVector > 0 Then
            For i = 0 To nrw
                For k = 12 To 14
                    wks.Cells(ns + 2 * np + 2 * i + 1, k).Value = 0
                Next
            Next
            For i = 1 To nrw
                wks.Cells(ns + 2 * np + 2 * i, 12).Value = prefXvals(i - 1)
                wks.Cells(ns + 2 * np + 2 * i, 13).Value = prefYvals(i - 1)
                wks.Cells(ns + 2 * np + 2 * i, 14).Value = prefZvals(i - 1)
            Next
        End If
        ' Ideal points follow the attribute rows directly in A:D; in ideal-point-only mode np is
        ' 0, so they start at row ns + 1. In 2-D the z column receives 0.
        If bIdeal Then
            For i = 1 To nrw
                wks.Cells(ns + 2 * np + i, 1).Value = prefDS.RowTitles(i)
                For k = 0 To 2
                    wks.Cells(ns + 2 * np + i, 2 + k).Value = IIf(k < nf, pResults(CInt(1 + (i - 1) * nf + k)), 0)
                Next
            Next
        End If
        ' The inner-product methods below read the map type from F6 and the counts from G6, H6 and
        ' J6 of this sheet.
        SaveExecutedSettings(frmSetup, wks.Cells(1, 1), ns, np, nf, CInt(frmSetup.numSeed.Value), nrw)
        ' The brand count stays in the shared globalBrands field after this method returns.
        globalBrands = ns

        ' Diagnostics: variance explained (the source of the Var and CumulVar charts), then the
        ' attribute fit, then the preference model's diagnostics.
        wksDiag = wbNew.Worksheets.Add(After:=wks)
        wksDiag.Name = "Positioning Diagnostics"
        If bPerceptualData Then
            ' Row 4 numbers the dimensions, row 5 holds each share and row 6 the running total;
            ' shares 0.6 and 0.25 give cumulative 0.6 and 0.85, shown as 60.00% and 85.00%.
            pos.FormatGrid(wksDiag, 2, 2, 2, variance.Length, "Variance Explained", "Proportion of the variance in the perceptual data explained by each dimension.", 0, "Dimensions", Nothing)
            wksDiag.Cells(5, 2).Value = "Variance explained"
            wksDiag.Cells(6, 2).Value = "Cumulative"
            cumulative = 0
            For k = 0 To variance.Length - 1
                cumulative += variance(k)
                wksDiag.Cells(4, 3 + k).Value = k + 1
                wksDiag.Cells(5, 3 + k).Value = variance(k)
                wksDiag.Cells(6, 3 + k).Value = cumulative
                wksDiag.Range(wksDiag.Cells(5, 3 + k), wksDiag.Cells(6, 3 + k)).NumberFormat = "0.00%"
            Next
            ' Attribute rows run from 12 to 11 + np; with np = 4 they fill rows 12 to 15 and the
            ' preference diagnostics start at row 18, which is 14 + np.
            pos.FormatGrid(wksDiag, 9, 2, np, 3, "Attributes", "Mean and variance of each attribute and the proportion of its variance the map explains.", 0, "Attributes", Nothing)
            wksDiag.Cells(11, 3).Value = "Mean"
            wksDiag.Cells(11, 4).Value = "Variance"
            wksDiag.Cells(11, 5).Value = "Variance Explained"
            For i = 0 To np - 1
                wksDiag.Cells(12 + i, 2).Value = dataDS.RowTitles(i + 1)
                wksDiag.Cells(12 + i, 3).Value = t2means(i)
                wksDiag.Cells(12 + i, 4).Value = t2Variance(i)
                wksDiag.Cells(12 + i, 5).Value = t2varExpl(i)
                wksDiag.Cells(12 + i, 5).NumberFormat = "0.00%"
            Next
        End If
        ' When vectors were fitted, the ideal-point diagnostics are not written even if bIdeal is
        ' set.
        If nrwVector > 0 Then
            pos.AddPrefDiagnosticsForVector(wksDiag, 14 + np, prefVariance, CInt(nrw))
        ElseIf bIdeal Then
            pos.AddIdealPointDiagnostics(wksDiag, 14 + np, prefDS, CInt(ns), CInt(nrw), modelShares, prefRecovery, diagnostics)
        End If

        ' Maps, one per pair of dimensions, connected to the chart handlers; poscharts_Activate and
        ' poscharts_Deactivate show and hide the "Help on this chart" control of the "Plot Area" bar.
        Try
            ' The lookup throws when the control does not exist; the Catch creates it hidden and
            ' attaches the handler only then, so later runs reuse one button with one handler.
            helpCommandBarButton = applicationObject.CommandBars("Plot Area").Controls("Help on this chart")
        Catch ex As Exception
            helpCommandBarButton = applicationObject.CommandBars("Plot Area").Controls.Add(Type:=Microsoft.Office.Core.MsoControlType.msoControlButton, Temporary:=True)
            helpCommandBarButton.Caption = "Help on this chart"
            helpCommandBarButton.Visible = False
            AddHandler helpCommandBarButton.Click, AddressOf poscharts_HelpMenu
        End Try
        wks.Activate()
        ' A 3-D map gets three charts and a 2-D map one.
        dimIterations = IIf(nf = 3, 3, 1)
        pos.AddNewChart(applicationObject, Me, dimIterations, np > 0, nrw > 0)
        ' This run's charts are taken as the last dimIterations entries of poschartArray; with
        ' five entries after a 3-D run, indices 2, 3 and 4 become poscharts, poscharts2 and
        ' poscharts3.
        poscharts = poschartArray(poschartArray.Length - dimIterations)
        If dimIterations = 3 Then
            poscharts2 = poschartArray(poschartArray.Length - 2)
            poscharts3 = poschartArray(poschartArray.Length - 1)
        End If
        If bPerceptualData Then
            ' Each variance chart goes after the current last sheet, the first built from the
            ' shares in row 5 and the second from the running totals in row 6, each range one
            ' column per dimension.
            varchart = wbNew.Charts.Add(After:=wbNew.Sheets(wbNew.Sheets.Count))
            pos.CreateTotalVar(varchart, wksDiag.Range(wksDiag.Cells(5, 3), wksDiag.Cells(5, 2 + variance.Length)))
            varchart = wbNew.Charts.Add(After:=wbNew.Sheets(wbNew.Sheets.Count))
            pos.CreateCumulativeVar(varchart, wksDiag.Range(wksDiag.Cells(6, 3), wksDiag.Cells(6, 2 + variance.Length)))
        End If
        ' The run ends with the first map shown.
        poscharts.Activate()
        Trace.WriteLine("-------------> End Positioning=" & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        ' The interactive view is offered only for three-dimensional maps.
        If frmSetup.chk3Dinteractive.Checked And nf = 3 Then
            ' The labels follow the order of the coordinate arrays, brands first and then
            ' attributes.
            Dim p1labels(CInt(ns + np - 1)) As String
            For j = 0 To ns - 1
                p1labels(j) = brandNames(j + 1)
            Next
            For i = 0 To np - 1
                p1labels(ns + i) = dataDS.RowTitles(i + 1)
            Next
            ' The 3-D interface gets the perceptual matrix when it was read, otherwise the
            ' preference matrix, together with the results and coordinates gathered above.
            Start3DInterface(If(bPerceptualData, dataDS.OutData, prefDS.OutData), rngSegs, bIdeal, ns, np, nf, nrw, CDbl(frmSetup.numMinAttrVar.Value), _
                             CDbl(frmSetup.numMinPrefVar.Value), pResults, pSvdOut, variance, t2means, t2Variance, t2varExpl, p1labels, _
                             p1xvals, p1yvals, p1zvals, prefXvals, prefYvals, prefZvals)
        End If
    End Sub

    ''' <summary>
    ''' Fills InnerProducts(brand, respondent) from the "Positioning Chart Data" sheet: for
    ''' "pref-vector" maps the inner product of the brand with the respondent's preference vector,
    ''' for ideal-point maps the distance between the brand and the respondent's ideal point.
    ''' </summary>
    Private Sub CalculateInnerProduct()
        ' The sheet is looked up by name in the active workbook, so a positioning output workbook
        ' must be active.
        Dim wks As Object = applicationObject.ActiveWorkbook.Worksheets("Positioning Chart Data")
        ' ns comes from G6 and nrw from J6; InnerProducts is rebuilt with one zero-based row per
        ' brand and one column per respondent.
        Dim ns As Integer = wks.Cells(6, 7).Value
        Dim nrw As Integer = wks.Cells(6, 10).Value
        Dim brand, respondent As Integer
        ReDim InnerProducts(ns - 1, nrw - 1)
        For brand = 1 To ns
            For respondent = 1 To nrw
                ' Brand coordinates are read from B:D of row brand, where the brands were written.
                InnerProducts(brand - 1, respondent - 1) = PositioningInnerProduct(wks, wks.Cells(brand, 2).Value, wks.Cells(brand, 3).Value, wks.Cells(brand, 4).Value, respondent)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Recomputes the row of the brand numbered brand (1-based, as in G3) for the new position held
    ''' in G1:I1.
    ''' </summary>
    Private Sub RecalculateInnerProduct(ByVal brand As Integer)
        ' Only this brand's row is replaced, so InnerProducts must already have been built by
        ' CalculateInnerProduct for the same sheet.
        Dim wks As Object = applicationObject.ActiveWorkbook.Worksheets("Positioning Chart Data")
        Dim respondent As Integer
        ' The respondent count in J6 is read once, when the loop starts.
        For respondent = 1 To wks.Cells(6, 10).Value
            InnerProducts(brand - 1, respondent - 1) = PositioningInnerProduct(wks, wks.Cells(1, 7).Value, wks.Cells(1, 8).Value, wks.Cells(1, 9).Value, respondent)
        Next
    End Sub

    ''' <summary>
    ''' The inner product of (x, y, z) with the respondent's vector tip (L:N, row ns+2np+2r) on
    ''' "pref-vector" maps, otherwise its distance to the respondent's ideal point (B:D, row
    ''' ns+2np+r).
    ''' </summary>
    Private Function PositioningInnerProduct(ByVal wks As Object, ByVal x As Double, ByVal y As Double, ByVal z As Double, ByVal respondent As Integer) As Double
        ' The base row is ns + 2 * np, the last attribute origin row; with ns = 6 and np = 4 it is
        ' 14.
        Dim row As Integer = wks.Cells(6, 7).Value + 2 * wks.Cells(6, 8).Value
        ' The map type is compared as exact text; any other value takes the distance branch.
        If wks.Cells(6, 6).Value = "pref-vector" Then
            ' Respondent 3 in the example above gives row 20, the row where that respondent's
            ' vector tip was written.
            row += 2 * respondent
            ' A larger value means the position lies further along the respondent's preference
            ' vector.
            Return x * wks.Cells(row, 12).Value + y * wks.Cells(row, 13).Value + z * wks.Cells(row, 14).Value
        End If
        ' Respondent 3 in the example above gives row 17, where that ideal point was written.
        row += respondent
        ' Example: position (1, 2, 0) and ideal point (4, 6, 0) give Sqrt(9 + 16) = 5; a smaller
        ' value means closer to the ideal point.
        Return Math.Sqrt((x - wks.Cells(row, 2).Value) ^ 2 + (y - wks.Cells(row, 3).Value) ^ 2 + (z - wks.Cells(row, 4).Value) ^ 2)
    End Function

End Class
