' Runs one Bass analysis from Excel: it reads choices saved on a hidden settings worksheet, shows
' the options dialog preloaded with them, and then asks the user to select the needed cell ranges
' through Excel input boxes. Results go into the class fields (_rngBassParameters, _rngForecast,
' _rngBassPastData, _rngPriceOrAdvertisingLevelsRange, ForecastScenarioArray, _iForecastPeriods
' and the parameter fields), and CreateAnalysisWks reads them at the end, so it must run last.
' Cancelling the dialog or any input box, or failing the demo hash check, leaves early without
' building a worksheet. When the workbook is writable and the user asks for it, the choices are
' written back to the hidden sheet through WriteCellRanges so the next run can reload them.
Option Explicit On

Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel


Imports System.Math
Imports GeneralMatrix

Imports ME4XL.Utils


Partial Public Class BassAnalysis

    Public Sub RunAnalysis(ByVal applicationObject As Object, ByVal pbDemo As Boolean)
        ' Kept in a class field; the licensing check near the end reads it.
        bDemo = pbDemo
        Dim dlg As frmBASSAnalysis = Nothing

        Try

            Dim bNewWorksheet As Boolean = False

            Trace.WriteLine("    RunAnalysis:  Entered " + Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()

            Dim xlWS As Object = Nothing ' Excel Worksheet
            ' DirectCast gives early-bound access to the Interop Application; the late-bound
            ' Object variables below rely on Option Strict being off.
            xlApp = DirectCast(applicationObject, Microsoft.Office.Interop.Excel.Application)
            Dim xlWB As Object = xlApp.ActiveWorkbook
            ' Leaves before any dialog is created; the Finally block still runs.
            If Not ValidWB(xlWB) Then
                Exit Sub
            End If

            dlg = New frmBASSAnalysis
            ' A read-only workbook cannot keep saved choices, so the dialog is told to disable
            ' that option.
            Dim bReadOnly As Boolean = xlWB.ReadOnly
            dlg.DisableSavingChoice = bReadOnly

            Try
                Trace.WriteLine("    find hidden worksheet in original workbook " + Now.ToString("H:mm:ss:ffff"))
                Trace.Flush()

                ' Worksheets(name) throws when no sheet has that name; the catch swallows this, so
                ' xlWS stays Nothing and marks a first run.
                xlWS = xlWB.Worksheets(HiddenSheetName)
                Trace.WriteLine("    Hidden worksheet was found in original workbook " + Now.ToString("H:mm:ss:ffff"))
                Trace.Flush()
            Catch ex As Exception
                Trace.WriteLine("    Hidden worksheet was not found " + Now.ToString("H:mm:ss:ffff"))
                Trace.Flush()
            End Try

            ' A new worksheet means no saved settings: later input boxes get no defaults, and
            ' saving creates the hidden sheet.
            If IsNothing(xlWS) Then
                bNewWorksheet = True
            Else
                bNewWorksheet = False
                ' Each saved setting is a label cell found with Cells.Find, with its value in the
                ' cell to its right (Offset(0, 1)); for flags, 1 means on and any other value off.
                ' A missing label leaves the dialog's own default.
                If Not IsNothing(xlWS.Cells.Find("Generalized Bass Model?")) Then
                    If xlWS.Cells.Find("Generalized Bass Model?").Offset(0, 1).Value = 1 Then
                        dlg.GeneralizedBASSModel = True
                    Else
                        dlg.GeneralizedBASSModel = False
                    End If
                End If
                If Not IsNothing(xlWS.Cells.Find("Past Data?")) Then
                    If xlWS.Cells.Find("Past Data?").Offset(0, 1).Value = 1 Then
                        dlg.PastData = True
                    Else
                        dlg.PastData = False
                    End If
                End If
                If Not IsNothing(xlWS.Cells.Find("Number of Forecasting Periods")) Then
                    dlg.numForecastPeriods.Value = xlWS.Cells.Find("Number of Forecasting Periods").Offset(0, 1).Value
                End If
                If Not IsNothing(xlWS.Cells.Find("Bass Parameters Cell Range")) Then
                    ' Holds the cell that sits next to the label, not the range it names; its
                    ' Value (stored address text) later becomes the input box default.
                    _rngBassParameters = xlWS.Cells.Find("Bass Parameters Cell Range").Offset(0, 1)
                End If
                If Not IsNothing(xlWS.Cells.Find("Forecasting Scenario Cell Range")) Then
                    ' This address is turned into a real range because the default-building loop
                    ' below walks its columns; quotes are stripped first because the stored text
                    ' carries extra quote marks.
                    _rngForecast = GetRangeFromAddress( _
                        xlWB, xlWS.Cells.Find("Forecasting Scenario Cell Range").Offset(0, 1).Value.Replace("'", ""))
                End If
                If Not IsNothing(xlWS.Cells.Find("Bass Past Data Cell Range")) Then
                    _rngBassPastData = xlWS.Cells.Find("Bass Past Data Cell Range").Offset(0, 1)
                End If
                If Not IsNothing(xlWS.Cells.Find("Past Periods")) Then
                    _iPastPeriods = xlWS.Cells.Find("Past Periods").Offset(0, 1).Value
                End If

                If Not IsNothing(xlWS.Cells.Find("Price/Advertising levels")) Then
                    _rngPriceOrAdvertisingLevelsRange = xlWS.Cells.Find("Price/Advertising levels").Offset(0, 1)
                End If

                If Not IsNothing(xlWS.Cells.Find("Sensitivity analysis option")) Then
                    If xlWS.Cells.Find("Sensitivity analysis option").Offset(0, 1).Value = 1 Then
                        dlg.chkVaryParameters.Checked = True
                    Else
                        dlg.chkVaryParameters.Checked = False
                    End If
                End If

                If Not IsNothing(xlWS.Cells.Find("Parameter p?")) Then
                    If xlWS.Cells.Find("Parameter p?").Offset(0, 1).Value = 1 Then
                        dlg.chkParameterP.Checked = True
                    Else
                        dlg.chkParameterP.Checked = False
                    End If
                End If
                If Not IsNothing(xlWS.Cells.Find("Parameter q?")) Then
                    If xlWS.Cells.Find("Parameter q?").Offset(0, 1).Value = 1 Then
                        dlg.chkParameterQ.Checked = True
                    Else
                        dlg.chkParameterQ.Checked = False
                    End If
                End If
                If Not IsNothing(xlWS.Cells.Find("Market Potential?")) Then
                    If xlWS.Cells.Find("Market Potential?").Offset(0, 1).Value = 1 Then
                        dlg.chkMarketPotential.Checked = True
                    Else
                        dlg.chkMarketPotential.Checked = False
                    End If
                End If

                If Not IsNothing(xlWS.Cells.Find("Parameter p Value")) Then
                    dlg.numParameterP.Value = xlWS.Cells.Find("Parameter p Value").Offset(0, 1).Value
                End If
                If Not IsNothing(xlWS.Cells.Find("Parameter q Value")) Then
                    dlg.numParameterQ.Value = xlWS.Cells.Find("Parameter q Value").Offset(0, 1).Value
                End If
                ' A non-numeric saved value falls back to 1 so the numeric control is never given
                ' text.
                Dim oTemp As Object = xlWS.Cells.Find("Market Potential Value")
                If Not IsNothing(oTemp) Then
                    oTemp = oTemp.Offset(0, 1).Value
                    If Not IsNumeric(oTemp) Then
                        oTemp = 1
                    End If
                    dlg.numMarketPotential.Value = oTemp
                End If
            End If

            Trace.WriteLine("    Show Run BASS Analysis Form " + Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()

            ' Only OK copies the dialog's values into the fields that the rest of this method and
            ' CreateAnalysisWks read; Cancel exits and leaves them as they were.
            If dlg.ShowDialog() = DialogResult.OK Then
                _CurrentJob = enBASS.Analysis
                _bBassModelAvailable = dlg.GeneralizedBASSModel
                _bPastPeriodsAvailable = dlg.PastData
                _iForecastPeriods = dlg.ForecastPeriods
                _bVaryParameters = dlg.VaryParameters
                _dParameterP = dlg.ParameterP
                _dParameterQ = dlg.ParameterQ
                _dMarketPortential = dlg.MarketPortential
            Else
                Exit Sub
            End If

            Trace.WriteLine("    User clicked ""Next"". Start Analysis " + Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()

            Trace.WriteLine("    Selecting Bass Parameters Cell Range " + Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()

            ' GetPath(False) supplies the folder of the help file passed to every input box;
            ' iHelpContextID is never assigned, so it stays 0.
            Dim res As New InstallInfo
            Dim strRes As String = ""
            Dim iHelpContextID As Integer
            Dim [variant] As Object
            ' The prompt lists the generalized model's extra parameters only when that model is
            ' chosen.
            If Not _bBassModelAvailable Then
                strRes = "Please select Cell Range for Bass Parameters." & vbCrLf & vbCrLf & _
                    "The cells should contain Market Potential, Market" & vbCrLf & _
                    "Penetration and Market Growth Rate."
            Else
                strRes = "Please select Cell Range for Bass Parameters." & vbCrLf & vbCrLf & _
                    "The cells should contain Market Potential, Market" & vbCrLf & _
                    "Penetration, Market Growth Rate, Market Price Elasticity," & vbCrLf & _
                    "and Advertising and Price Coefficients."
            End If


            ' InputBox with Type:=8 returns a Range when the user selects cells and returns False
            ' when the user cancels, which is why each result is tested for both below.
            If bNewWorksheet Then
                [variant] = xlApp.InputBox(strRes, "Bass Analysis", HelpFile:=res.GetPath(False) + "Dolphin.chm", _
                                        HelpContextID:=iHelpContextID, Type:=8)
            Else
                [variant] = xlApp.InputBox(strRes, "Bass Analysis", _
                                        Default:=_rngBassParameters.Value, _
                                        HelpFile:=res.GetPath(False) + "Dolphin.chm", _
                                        HelpContextID:=iHelpContextID, Type:=8)
            End If

            If TypeOf [variant] Is Range Then
                If IsNothing([variant]) Then
                    Exit Sub
                Else
                    ' The address is stored with its sheet name for saving; the leading quote
                    ' marks are removed again with Replace when read back.
                    SelBASSPref.BASSParametersRange = "''" & [variant].Worksheet.Name & "'!" & [variant].Address.ToString
                    _rngBassParameters = [variant]

                    Trace.WriteLine("    Selected Bass Parameters Cell Range " + Now.ToString("H:mm:ss:ffff"))
                    Trace.Flush()

                End If
            ElseIf [variant] = False Then
                Exit Sub
            End If

            strRes = "Please select Cell Range for Forecasting Scenarios." & vbCrLf & vbCrLf & _
                     "Each Column should contain Scenario Label, Market" & vbCrLf & _
                     "Potential, and p and q Parameters. There should be as " & vbCrLf & _
                     "many columns as there are scenarios."
            ' Cleared so the loop below can build the default address text step by step.
            [variant] = Nothing
            Dim vAddress As Object = Nothing
            Dim i As Integer = 0
            Dim j As Integer
            If bNewWorksheet Then
                [variant] = xlApp.InputBox(strRes, "Bass Analysis", HelpFile:=res.GetPath(False) + "Dolphin.chm", _
                                        HelpContextID:=iHelpContextID, Type:=8)
            Else
                ' Builds the default from the saved range: each column whose first cell is
                ' non-empty adds its rows 1 to 4. Example: saved B2:D5 with labels in B2 and D2
                ' but C2 empty gives 'Sheet'!$B$2:$B$5,$D$2:$D$5.
                For j = 1 To _rngForecast.Columns.Count
                    If Not IsNothing(_rngForecast(1, j).Value) Then
                        If [variant] <> String.Empty Then
                            vAddress = _rngForecast.Worksheet.Name & "'!" & _rngForecast.Item(1, j).Address.ToString & ":" & _
                            _rngForecast.Item(4, j).Address.ToString
                            ' Union joins the address built so far with this column's four cells;
                            ' if the columns are not adjacent, the result is a multi-area address.
                            [variant] = "'" & _rngForecast.Worksheet.Name & "'!" & xlApp.Union( _
                            GetRangeFromAddress(xlWB, [variant].Replace("'", "")), _
                            GetRangeFromAddress(xlWB, vAddress.Replace("'", ""))).Address.ToString
                        Else
                            [variant] = "'" & _rngForecast.Worksheet.Name & "'!" & _rngForecast.Item(1, j).address.ToString & ":" & _
                           _rngForecast.Item(4, j).address.ToString
                        End If
                        i = i + 1
                    End If
                Next

                ' The built text is given as the default selection; on a first run the plain
                ' prompt above is used instead.
                [variant] = xlApp.InputBox(strRes, "BASS Analysis", Default:=[variant], _
                                        HelpFile:=res.GetPath(False) + "Dolphin.chm", _
                                        HelpContextID:=iHelpContextID, Type:=8)
            End If

            If TypeOf [variant] Is Range Then
                If IsNothing([variant]) Then
                    Exit Sub
                Else
                    SelBASSPref.ForecastingScenarioCellRange = "''" & [variant].Worksheet.Name & "'!" & [variant].Address.ToString
                    _rngForecast = [variant]
                    [variant] = Nothing

                    ' The scenario table is read only when the first cell holds a value; otherwise
                    ' the run stops.
                    If _rngForecast.Columns.Count > 0 And Not IsNothing(_rngForecast(1, 1).Value) Then

                        ' Columns are summed over all areas because Columns.Count of a multi-area
                        ' range counts only its first area. Example: areas of 2 and 1 columns give
                        ' i = 3.
                        i = 0
                        Dim ii As Integer
                        For ii = 1 To _rngForecast.Areas.Count
                            Dim u As Object = _rngForecast.Areas(ii)
                            i = i + u.Columns.Count
                        Next
                        ' One row per scenario column and four values each, in the order the
                        ' prompt asks: label, market potential, p and q. With i = 3 this is 3 by
                        ' 4, indexed 0 to 2 and 0 to 3.
                        ReDim ForecastScenarioArray(0 To i - 1, 0 To 3)
                        i = 0
                        For ii = 1 To _rngForecast.Areas.Count
                            Dim u As Object = _rngForecast.Areas(ii)
                            If u.Columns.Count > 0 Then
                                ' Column j of each area becomes row i of the array, continuing
                                ' across areas, so scenarios keep their left-to-right order of
                                ' selection.
                                For j = 0 To u.Columns.Count - 1
                                    ForecastScenarioArray(i, 0) = u.Cells.Item(1, j + 1).Value
                                    ForecastScenarioArray(i, 1) = u.Cells.Item(2, j + 1).Value
                                    ForecastScenarioArray(i, 2) = u.Cells.Item(3, j + 1).Value
                                    ForecastScenarioArray(i, 3) = u.Cells.Item(4, j + 1).Value
                                    i = i + 1
                                Next
                            End If
                        Next

                        Trace.WriteLine("    Selected Forecasting Scenarios Cell Range " + Now.ToString("H:mm:ss:ffff"))
                        Trace.Flush()

                    Else
                        Exit Sub
                    End If

                End If
            ElseIf [variant] = False Then
                Exit Sub
            End If


            ' Past data is asked for only when the dialog said it exists; the prompt names the
            ' price and advertising columns only for the generalized model.
            If _bPastPeriodsAvailable Then
                If Not _bBassModelAvailable Then
                    strRes = "Please select Cell Range for Past Data." & vbCrLf & vbCrLf & _
                        "The first two columns should contain Adoptions and" & vbCrLf & _
                        "Cumulated Adoptions per period."
                Else
                    strRes = "Please select Cell Range for Past Data." & vbCrLf & vbCrLf & _
                        "The first two columns should contain Adoptions and" & vbCrLf & _
                        "Cumulated Adoptions per period, the next two columns" & vbCrLf & _
                        "should contain Relative Price and Advertising levels."
                End If
                If bNewWorksheet Then
                    [variant] = xlApp.InputBox(strRes, "Bass Analysis", HelpFile:=res.GetPath(False) + "Dolphin.chm", _
                                            HelpContextID:=iHelpContextID, Type:=8)
                Else
                    [variant] = xlApp.InputBox(strRes, "Bass Analysis", Default:=_rngBassPastData.Value, _
                                            HelpFile:=res.GetPath(False) + "Dolphin.chm", _
                                            HelpContextID:=iHelpContextID, Type:=8)
                End If
                If TypeOf [variant] Is Range Then
                    If IsNothing([variant]) Then
                        Exit Sub
                    Else
                        SelBASSPref.BASSPastDataRange = "''" & [variant].Worksheet.Name & "'!" & [variant].Address.ToString
                        _rngBassPastData = [variant]
                        ' Past rows are added to the forecast horizon. Example: 5 forecast periods
                        ' and 10 past rows give 15.
                        _iForecastPeriods += _rngBassPastData.Rows.Count

                        Trace.WriteLine("    Selected Bass Past Data Cell Range " + Now.ToString("H:mm:ss:ffff"))
                        Trace.Flush()

                    End If
                ElseIf [variant] = False Then
                    Exit Sub
                End If
            End If

            ' The generalized model needs future price and advertising levels, one row per period.
            If _bBassModelAvailable = True Then
                strRes = "Please select Cell Range for Future Relative" & vbCrLf & _
                    "Price/Advertising Levels." & vbCrLf & vbCrLf & _
                    "The first column should contain Relative Price Levels, the" & vbCrLf & _
                    "second column Relative Advertising Levels."
                If bNewWorksheet Then
                    [variant] = xlApp.InputBox(strRes, "Bass Analysis", HelpFile:=res.GetPath(False) + "Dolphin.chm", _
                                            HelpContextID:=iHelpContextID, Type:=8)
                Else
                    [variant] = xlApp.InputBox(strRes, "Bass Analysis", Default:=_rngPriceOrAdvertisingLevelsRange.Value, _
                                            HelpFile:=res.GetPath(False) + "Dolphin.chm", _
                                            HelpContextID:=iHelpContextID, Type:=8)
                End If
                If TypeOf [variant] Is Range Then
                    If IsNothing([variant]) Then
                        Exit Sub
                    Else
                        SelBASSPref.PriceOrAdvertisingLevelsRange = "''" & [variant].Worksheet.Name & "'!" & [variant].Address.ToString
                        _rngPriceOrAdvertisingLevelsRange = [variant]
                        If _bPastPeriodsAvailable Then
                            ' With this model the row counts decide the horizon and replace the
                            ' dialog's number. Example: 10 past rows plus 8 level rows give 18;
                            ' without past data it is 8.
                            _iForecastPeriods = _rngBassPastData.Rows.Count + _rngPriceOrAdvertisingLevelsRange.Rows.Count
                        Else
                            _iForecastPeriods = _rngPriceOrAdvertisingLevelsRange.Rows.Count
                        End If

                        Trace.WriteLine("    Selected Relative Price/Advertising Levels Cell Range " + Now.ToString("H:mm:ss:ffff"))
                        Trace.Flush()

                    End If
                ElseIf [variant] = False Then
                    Exit Sub
                End If
            End If
            Trace.WriteLine("   Demo?  " + CStr(bDemo))
            Trace.Flush()
            ' check licensing result
            If bDemo Then
                Try
                    ' Loops start at 1, so row 0 and column 0 of the array stay 0 and are hashed
                    ' that way.
                    Dim arrValues(_rngPriceOrAdvertisingLevelsRange.Rows.Count, _
                                  _rngPriceOrAdvertisingLevelsRange.Columns.Count) As Double
                    For i = 1 To _rngPriceOrAdvertisingLevelsRange.Rows.Count
                        For j = 1 To 2
                            arrValues(i, j) = _rngPriceOrAdvertisingLevelsRange.Cells(i, j).Value
                        Next
                    Next
                    Dim strFindHash As String = Licensing.Findhash(arrValues)
                    Dim strDefaultHash As String = Licensing.GetDefaultHash(xlWB, HiddenSheetName)
                    If String.Compare(strFindHash, strDefaultHash) <> 0 Then
                        Trace.WriteLine("Saved:  " + strDefaultHash)
                        Trace.Flush()

                        Licensing.MessageBoxCommercialDemo()
                        Exit Sub
                    End If
                Catch ex As Exception
                    Licensing.MessageBoxCommercialDemo()
                    Exit Sub
                End Try
            End If
            ' Choices are saved only when the workbook is writable and the dialog's save option is
            ' checked.
            If Not bReadOnly And dlg.chkSaveChoice.Checked Then
                If bNewWorksheet Then
                    Trace.WriteLine("    Adding worksheet for hidden sheet " + Now.ToString("H:mm:ss:ffff"))
                    Trace.Flush()


                    ' The added sheet gets the hidden name so that the lookup at the start finds
                    ' it next time; it is hidden from the user.
                    xlWS = xlWB.Worksheets.Add()

                    Trace.WriteLine("    Added worksheet for hidden sheet " + Now.ToString("H:mm:ss:ffff"))
                    Trace.Flush()


                    xlWS.Name = HiddenSheetName
                    xlWS.Visible = XlSheetVisibility.xlSheetHidden

                    Trace.WriteLine("    Modified worksheet for hidden sheet " + Now.ToString("H:mm:ss:ffff"))
                    Trace.Flush()


                    xlWS.Columns("A:A").ColumnWidth = 2
                End If
                ' When unchecked, no value is written here, so SelBASSPref keeps whatever it held.
                If dlg.chkPastData.Checked Then
                    SelBASSPref.PastData = 1
                End If
                ' Saves the dialog's value, not the horizon adjusted above from row counts.
                SelBASSPref.NumOfForecastingScenario = dlg.numForecastPeriods.Value
                If Not IsNothing(_rngBassPastData) Then
                    SelBASSPref.NumOfPastPeriods = _rngBassPastData.Rows.Count
                End If
                ' Flags are saved as "1" or "0", matching the test against 1 used when they are
                ' reloaded; values are saved only for checked parameters.
                If dlg.chkVaryParameters.Checked Then
                    SelBASSPref.SensitivityAnalysis = "1"
                    If dlg.chkParameterP.Checked Then
                        SelBASSPref.ParameterP = "1"
                        SelBASSPref.ParameterPValue = dlg.numParameterP.Value
                    Else
                        SelBASSPref.ParameterP = "0"
                    End If
                    If dlg.chkParameterQ.Checked Then
                        SelBASSPref.ParameterQ = "1"
                        SelBASSPref.ParameterQValue = dlg.numParameterQ.Value
                    Else
                        SelBASSPref.ParameterQ = "0"
                    End If
                    If dlg.chkMarketPotential.Checked Then
                        SelBASSPref.MarketPotetial = "1"
                        SelBASSPref.MarketPotetialValue = dlg.numMarketPotential.Value
                    Else
                        SelBASSPref.MarketPotetial = "0"
                    End If
                Else
                    SelBASSPref.SensitivityAnalysis = "0"
                    SelBASSPref.ParameterP = "0"
                    SelBASSPref.ParameterQ = "0"
                    SelBASSPref.MarketPotetial = "0"
                End If
                ' xlWS is set when the sheet already existed or was just added; WriteCellRanges
                ' writes the label and value pairs that the reload code searches for.
                If Not IsNothing(xlWS) Then
                    WriteCellRanges(xlWS, SelBASSPref)
                End If
            End If

            Trace.WriteLine("    Creating BASS Analysis Worksheet. " + Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()

            ' Builds the output from the fields and array filled above.
            CreateAnalysisWks()

            Trace.WriteLine("    Created BASS Analysis Worksheet. " + Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()

        Catch ex As Exception
            ' Any failure in the steps above is logged with its full trace and shown to the user,
            ' and the method then ends.
            Trace.WriteLine("    Exception in BASSAnalysis::RunAnalysis:")
            Trace.WriteLine(ex.ToString)
            Trace.Flush()

            MessageBox.Show(ex.Message, "RunAnalysis", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The Finally block runs on every Exit Sub too, so the dialog is always released and
            ' screen updating is switched back on.
            If Not IsNothing(dlg) Then
                dlg.Dispose()
            End If
            xlApp.ScreenUpdating = True
        End Try
    End Sub

End Class
