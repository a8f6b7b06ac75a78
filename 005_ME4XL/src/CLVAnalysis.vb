' Runs a customer lifetime value analysis in Excel, from the user's settings through to a finished
' analysis worksheet. The start form is shown first, prefilled from a hidden settings sheet when
' the workbook has one. Its choices go into class fields and SelCLVPref. Two InputBox prompts then
' collect the segment table and the transition matrix, and each selected cell is validated.
' Optionally the choices are written back to the hidden sheet. ExtractDataToArrays must run after
' both ranges are set, because the demo hash check and CreateAnalysisWks read the arrays it fills.
Option Strict Off
Option Explicit On

Imports _Excel = Microsoft.Office.Interop.Excel

Imports ME4XL.ConjointLib
Imports ME4XL.CommonTools
Imports System.Windows.Forms
Imports System
Imports System.Diagnostics

Partial Public Class CLVAnalysis


    ''' <summary>
    ''' When bDemo is True, the transition matrix must match the hash stored in the workbook before
    ''' any analysis sheet is built. Every failure is caught at the end and shown to the user in a
    ''' message box.
    ''' </summary>
    Public Sub RunAnalysis(ByVal applicationObject As Object, ByVal bDemo As Boolean)

        Dim varUserInputRange As Object   ' Range, bool FALSE
        Dim frmStart As frmCLVAnalysis
        Dim bWSNotFound As Boolean, bCheckSavingResult As Boolean
        Dim i As Integer, j As Integer
        Dim wkbook As Object, wksheet As Object
        Dim e As Exception
        Dim iTimeOutValue As Integer
        Dim objInstallInfo As InstallInfo
        Dim strMessage As String
        Dim varDefaultAddress As String
        Dim bNoCustomers As Boolean, bNoMargins As Boolean
        Dim varTranMatDefault As String
        Dim savedHash As String, calculatedHash As String

        Try

            wkbook = Nothing
            wksheet = Nothing
            bWSNotFound = False

            Trace.WriteLine("    RunAnalysis:  Entered " + Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()

            ' This is kept in a class field so the later InputBox calls and the Catch block can
            ' reach the same Excel instance.
            xlApp = applicationObject

            ' If data not valid, get out...
            wkbook = CType(xlApp.ActiveWorkbook, _Excel.Workbook)

            ' An invalid active workbook ends the run silently, before any form appears.
            If Not Utils.ValidWB(wkbook) Then Return

            ' Create Start form in order to get user start point...
            frmStart = New frmCLVAnalysis()
            ' For a read-only workbook the form's save option is disabled, and the hidden sheet is
            ' never written further down.
            bCheckSavingResult = wkbook.ReadOnly               ' Check saving choice for Read-Only workbook
            frmStart.DisableSavingChoice = bCheckSavingResult

#Region " Start Form to get user start point "

            ' Show start form; don't do RESTORE SETTINGS...if user clicks Cancel, exit macro...if user clicks OK, restore previous settings...
            ' show CLV Analysis form

            Trace.WriteLine("    Show Run CLV Analysis Form " + Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()

            Try
                Trace.WriteLine("    find hidden worksheet in original workbook " + Now.ToString("H:mm:ss:ffff"))
                Trace.Flush()

                ' Asking for a sheet that doesn't exist raises an exception here. It is swallowed,
                ' so wksheet stays Nothing and the check below sets bWSNotFound.
                wksheet = wkbook.Worksheets(HiddenSheetName)

                Trace.WriteLine("    Hidden worksheet was found in original workbook " + Now.ToString("H:mm:ss:ffff"))
                Trace.Flush()

            Catch ex As Exception
                Trace.WriteLine("    Hidden worksheet was not found " + Now.ToString("H:mm:ss:ffff"))
                Trace.Flush()
            End Try

            If IsNothing(wksheet) Then
                bWSNotFound = True

            Else
                bWSNotFound = False

                ' Pre-populate Num. of Periods
                If IsNothing(wksheet.Cells.Find("Number of Periods")) = False Then
                    ' Each setting is stored in the cell to the right of its label. A missing
                    ' label leaves the form's own default in place.
                    frmStart.NoOfPeriods = wksheet.Cells.Find("Number of Periods").Offset(0, 1).Value
                End If

                ' Pre-populate Discount Factor
                If IsNothing(wksheet.Cells.Find("Discount Factor")) = False Then
                    frmStart.DiscountFactor = wksheet.Cells.Find("Discount Factor").Offset(0, 1).Value
                End If

                ' Pre-populate No Period One Discount Factor
                If IsNothing(wksheet.Cells.Find("No Period One Discount Factor")) = False Then
                    ' The stored cell must read as True or False text. Any other value throws, and
                    ' the outer Catch ends the run.
                    frmStart.chkNoPeriod1Discount.Checked = Boolean.Parse(wksheet.Cells.Find("No Period One Discount Factor").Offset(0, 1).Value)
                End If

                ' Pre-populate Customer Mode
                ' There are three customer mode, transactional, contractual and transactional and contractual
                ' Both contract and transactional is set as transactional also
                ' Transaction mode is checked at default
                ' First configure the radio button, then find value at worksheet		
                frmStart.rbTransactional.Checked = True
                frmStart.rbContractional.Checked = False
                If IsNothing(wksheet.Cells.Find("Customer Mode")) = False Then
                    ' Only the exact text "contractual" switches the radio buttons. Any other
                    ' value keeps the transactional default set just above.
                    If wksheet.Cells.Find("Customer Mode").Offset(0, 1).Value = "contractual" Then
                        frmStart.rbTransactional.Checked = False
                        frmStart.rbContractional.Checked = True
                    End If
                End If
            End If


#End Region

            ' wait for users to input setting...
            If frmStart.ShowDialog() = DialogResult.OK Then

                ' Set global vars based on info in form
                _CurrentJob = enCLV.Analysis
                ' These fields feed the calculation, and the same values are copied into
                ' SelCLVPref so they can be saved to the hidden sheet.
                _iPeriods = frmStart.NoOfPeriods                        ' NOTE: now we may set _iPeriods to the defaults in frmStart...
                _iDiscFactor = frmStart.DiscountFactor                  ' no longer non-sense vals.


                'record user defined value that needs to be saved later for reproduce
                SelCLVPref.NoOfPeriods = _iPeriods
                SelCLVPref.DiscountFactor = _iDiscFactor
                SelCLVPref.NotApplyPeriod1Discount = frmStart.chkNoPeriod1Discount.Checked

                ' Only two modes are recorded, so anything other than the contractual button
                ' counts as transactional.
                If frmStart.rbContractional.Checked Then
                    SelCLVPref.ModelMode = CLVPreferences.customerMode.Contractual
                Else
                    SelCLVPref.ModelMode = CLVPreferences.customerMode.Transactional
                End If

                Trace.WriteLine("    User clicked ""Next"". Start Analysis " + Now.ToString("H:mm:ss:ffff"))
                Trace.Flush()

#Region " Build preference form first and before running the calculation "
                Try
                    Trace.WriteLine("    find hidden worksheet in original workbook " + Now.ToString("H:mm:ss:ffff"))
                    Trace.Flush()

                    ' The lookup is repeated after the dialog closes. bWSNotFound then decides
                    ' whether the InputBoxes get stored defaults and whether a new hidden sheet is
                    ' added later.
                    wksheet = wkbook.Worksheets(HiddenSheetName)

                    Trace.WriteLine("    Hidden worksheet was found in original workbook " + Now.ToString("H:mm:ss:ffff"))
                    Trace.Flush()

                Catch ex As Exception
                    Trace.WriteLine("    Hidden worksheet was not found " + Now.ToString("H:mm:ss:ffff"))
                    Trace.Flush()
                End Try

                If IsNothing(wksheet) Then
                    bWSNotFound = True
                Else
                    bWSNotFound = False
                End If

#Region " Build segment range and segment model parameter      "
                Trace.WriteLine("    Selecting Segment Description Cell Range " + Now.ToString("H:mm:ss:ffff"))
                Trace.Flush()

                objInstallInfo = New InstallInfo()

                strMessage = "Please select Cell Range for Segment Description." & vbCrLf & vbCrLf
                strMessage &= "The first column should contain segment names, then" & vbCrLf
                strMessage &= "number of customers, gross margins and marketing costs" & vbCrLf
                strMessage &= "per customer/period in that segment."

                If bWSNotFound = True Then
                    ' With Type:=8, InputBox returns a Range object when the user selects cells,
                    ' or False when the user cancels.
                    varUserInputRange = xlApp.InputBox(Prompt:=strMessage, Title:="CLV Analysis", Type:=8, HelpFile:=InstallInfo.GetPath(False) + "MExl.chm", HelpContextID:=iTimeOutValue)
                Else
                    ' The stored address text becomes the prompt's default. If the label is
                    ' missing, Offset on Nothing throws and the outer Catch reports it. _rngSeg
                    ' here points only at the label's cell and is replaced once the user picks a
                    ' range.
                    _rngSeg = wksheet.Cells.Find("Segment Description Cell Range").Offset(0, 1)
                    varDefaultAddress = _rngSeg.Value.ToString
                    varUserInputRange = xlApp.InputBox(Prompt:=strMessage, Title:="CLV Analysis", Default:=varDefaultAddress, Type:=8, HelpFile:=InstallInfo.GetPath(False) + "MExl.chm", HelpContextID:=iTimeOutValue)
                End If

                If TypeOf varUserInputRange Is _Excel.Range Then
                    If IsNothing(varUserInputRange) = False Then
                        ' A sheet-qualified address is saved so the same selection can be offered
                        ' again on the next run.
                        SelCLVPref.SegmentDescriptionCellRange = "''" + varUserInputRange.Worksheet.Name.ToString + "'!" + varUserInputRange.Address.ToString
                        _rngSeg = varUserInputRange                 ' set global var
                        ' The last row of the selection is the lost customers, so segments are rows
                        ' minus one; a selection of A1:E5 gives 4 segments.
                        _iSegments = _rngSeg.Columns.Item(1).Rows.Count - 1
                        SelCLVPref.NoOfSegments = _iSegments

                        Trace.WriteLine("    Selected Segmentation Cell Range " + Now.ToString("H:mm:ss:ffff"))
                        Trace.Flush()

                        ' Check number of values by row and further numeric checking as appropriate...

                        bNoCustomers = True           ' flag error
                        bNoMargins = True

                        ' Every row is scanned, including the last (lost customers) row, and every
                        ' column from the second on. Any non-zero text in column 2 clears
                        ' bNoCustomers, and any in columns 3 or 4 clears bNoMargins. For example,
                        ' if column 2 shows 0 on every row, _bCUST ends False.
                        For i = 1 To _rngSeg.Rows.Count
                            For j = 2 To _rngSeg.Columns.Count
                                Select Case j
                                    Case 2
                                        If _rngSeg.Item(i, j).text <> 0 Then
                                            bNoCustomers = False
                                        End If
                                    Case 3, 4
                                        If _rngSeg.Item(i, j).text <> 0 Then
                                            bNoMargins = False
                                        End If
                                End Select
                                ' Each scanned cell is validated on the worksheet that actually
                                ' holds the selection, which may differ from the active sheet.
                                DataIntegrity.ValidateRange(xlApp, wkbook, CType(wkbook.Worksheets(_rngSeg.Worksheet.Name()), _Excel.Worksheet), _rngSeg.Item(i, j), False)
                            Next j
                        Next i

                        ' These flags are True when at least one row had a non-zero customer
                        ' count, or a non-zero margin or cost.
                        _bCUST = Not bNoCustomers
                        _bMARG = Not bNoMargins

                    Else        ' reset pointer and get user input range again...
                        Return
                    End If

                ElseIf varUserInputRange = False Then
                    Return
                End If

#End Region

#Region " Build tran mat range and segment model parameter      "
                strMessage = "Please select Cell Range for Transition Matrix." & vbCrLf & vbCrLf
                strMessage &= "Matrix should not contain labels, and should contain N" & vbCrLf
                strMessage &= "rows and N columns, where N is the number of segments."
                If bWSNotFound = True Then
                    varUserInputRange = xlApp.InputBox(Prompt:=strMessage, Title:="CLV Analysis", Type:=8, HelpFile:=InstallInfo.GetPath(False) + "MExl.chm", HelpContextID:=iTimeOutValue)
                Else
                    ' The stored matrix address, taken from the cell next to its label, becomes
                    ' the prompt's default.
                    _rngTranMat = wksheet.Cells.Find("Transition Matrix Cell Range").Offset(0, 1)
                    varTranMatDefault = _rngTranMat.Value
                    varUserInputRange = xlApp.InputBox(Prompt:=strMessage, Title:="CLV Analysis", Default:=varTranMatDefault, Type:=8, HelpFile:=InstallInfo.GetPath(False) + "MExl.chm", HelpContextID:=iTimeOutValue)
                End If
                If TypeOf varUserInputRange Is _Excel.Range Then
                    If IsNothing(varUserInputRange) = False Then
                        ' Stored in the same sheet-qualified form as the segment range.
                        SelCLVPref.TransitionMatrixCellRange = "''" & varUserInputRange.Worksheet.Name & "'!" & varUserInputRange.Address.ToString
                        _rngTranMat = varUserInputRange
                        Trace.WriteLine("    Selected Transition Matrix Cell Range " + Now.ToString("H:mm:ss:ffff"))
                        Trace.Flush()

                        ' Every cell is validated, including the first column, because the matrix
                        ' is expected to hold no labels. The last argument is True here, where the
                        ' segment cells passed False.
                        For i = 1 To _rngTranMat.Rows.Count
                            For j = 1 To _rngTranMat.Columns.Count
                                DataIntegrity.ValidateRange(xlApp, wkbook, CType(wkbook.Worksheets(_rngTranMat.Worksheet.Name()), _Excel.Worksheet), _rngTranMat.Item(i, j), True)
                            Next j
                        Next i

                    Else        ' reset pointer and get user input range again...
                        ' Cancelling at this point returns after the segment settings are already
                        ' held in memory, but before anything is saved.
                        Return
                    End If

                ElseIf varUserInputRange = False Then
                    Return
                End If

#End Region

                ' Now decide whether to create a new worksheet (or copy of) for the hidden sheet with summary input info...
                If Not (bCheckSavingResult) And frmStart.chk_SaveChoice.Checked Then
                    If bWSNotFound Then
                        Trace.WriteLine("    Adding worksheet for hidden sheet " + Now.ToString("H:mm:ss:ffff"))
                        Trace.Flush()

                        ' A new sheet is added, then named and hidden, so that later runs find it
                        ' by HiddenSheetName.
                        wksheet = wkbook.Worksheets.Add()

                        Trace.WriteLine("    Added worksheet for hidden sheet " + Now.ToString("H:mm:ss:ffff"))
                        Trace.Flush()

                        wksheet.Name = HiddenSheetName
                        wksheet.Visible = _Excel.XlSheetVisibility.xlSheetHidden

                        Trace.WriteLine("    Modified worksheet for hidden sheet " + Now.ToString("H:mm:ss:ffff"))
                        Trace.Flush()
                        wksheet.Columns("A:A").ColumnWidth = 2
                    End If

                    If Not IsNothing(wksheet) Then
                        ' This runs for both an existing sheet and a newly added one, so the
                        ' stored settings are overwritten with this run's choices.
                        WriteCellRanges(wksheet, SelCLVPref)
                    End If
                End If
#End Region

                Trace.WriteLine("    Creating CLV Analysis Worksheet. " + Now.ToString("H:mm:ss:ffff"))
                Trace.Flush()

                ' Either way, now extract the user input data to the relevant arrays...
                ExtractDataToArrays()

                ' By this point ExtractDataToArrays has filled _TranMatrix, which the demo check
                ' below hashes.
                Trace.WriteLine("   Demo?  " & bDemo)
                Trace.Flush()

                If bDemo Then
                    ' The hash computed from the extracted matrix must exactly equal the one read
                    ' from the hidden sheet. On any difference the demo message is shown and the
                    ' run stops before an analysis sheet is created.
                    calculatedHash = Licensing.Findhash(Me._TranMatrix)
                    savedHash = Licensing.GetDefaultHash(wkbook, HiddenSheetName)
                    If String.Compare(calculatedHash, savedHash) <> 0 Then
                        Trace.WriteLine("Saved:  " & savedHash)
                        Trace.Flush()
                        Licensing.MessageBoxCommercialDemo()
                        Return
                    End If

                End If

                ' Screen updating is turned off only after every early Return, so no exit path
                ' leaves it off except an exception, which the Catch handles.
                xlApp.ScreenUpdating = False

                CreateAnalysisWks()

                Trace.WriteLine("    Created CLV Analysis Worksheet. " + Now.ToString("H:mm:ss:ffff"))
                Trace.Flush()
            End If

            ' Reached both after the analysis and when the start form is cancelled.
            xlApp.ScreenUpdating = True

        Catch e
            ' xlApp can still be Nothing if the failure happened before it was assigned.
            If xlApp IsNot Nothing Then xlApp.ScreenUpdating = True
            Trace.WriteLine("    Exception in CLVAnalysis::RunAnalysis:")
            Trace.WriteLine(e.ToString())
            Trace.Flush()

            ' Only the message is shown to the user. The full exception text goes to the trace
            ' output above.
            MessageBox.Show(e.Message, "RunAnalysis", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub ' RunAnalysis()

End Class
