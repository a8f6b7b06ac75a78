' Lets the user choose an analogous product's Bass p and q values in a dialog and writes them into
' a four-row column of the active workbook, and separately computes a 21-point cumulative adoption
' curve from p and q. RunAnalogy drives the flow: it checks the active workbook, shows
' frmBASSEstimateAnalogy, finds a target range through a hidden configuration sheet or by asking
' the user, then writes the values with SetCell. Along the way it sets the class fields xlApp and
' _rngForecast. CalculateSeries does not depend on the dialog and only fills its ByRef arrays.
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Reflection
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices
Partial Public Class BassAnalysis
    ''' <summary>
    ''' Worksheet looked up in the active workbook; whether it exists decides if a target range is
    ''' proposed from stored configuration or picked from scratch by the user.
    ''' </summary>
    Private Const HiddenSheetName As String = "me_bass_hidden"


#Region "Run Analogy Form"

    Public Sub RunAnalogy(ByVal applicationObject As Object)
        Try
            Dim savedObject As Object = Nothing
            Dim hiddenSheet As Object = Nothing
            Dim useInputBox As Boolean = False
            Dim usedForecastScenario As Boolean = False
            Dim rngBass As Object = Nothing

            System.Diagnostics.Trace.WriteLine("    RunAnalogy:  Entered " & Now.ToString("H:mm:ss:ffff"))
            System.Diagnostics.Trace.Flush()

            ' xlApp is a class-level field, so the error handler below uses this same application
            ' reference.
            xlApp = applicationObject

            savedObject = xlApp.ActiveWorkbook

            ' Ends silently when Utils.ValidWB rejects the active workbook, before any dialog
            ' appears.
            If Not Utils.ValidWB(savedObject) Then Exit Sub

            Dim activeWS As Object = savedObject.ActiveSheet

            Dim frm As New frmBASSEstimateAnalogy

            Dim isReadOnly As Boolean = savedObject.ReadOnly

            'Show the dialog
            System.Diagnostics.Trace.WriteLine("    Show Run Analogy Form " & Now.ToString("H:mm:ss:ffff"))
            System.Diagnostics.Trace.Flush()

            ' Only an OK result continues; any other result leaves the workbook untouched.
            If frm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

                Dim productName As String = frm.lstProducts.SelectedItem
                Dim pVal As Double = frm.PValue
                Dim qVal As Double = frm.QValue

                System.Diagnostics.Trace.WriteLine("    User clicked ""Next"". Start Analysis " & Now.ToString("H:mm:ss:ffff"))
                System.Diagnostics.Trace.Flush()

                Dim ValueFound As Boolean = False
                Dim forecastCellAddress As Object = Nothing
                Dim op As Integer

                Try
                    System.Diagnostics.Trace.WriteLine("    find hidden worksheet in original workbook " & Now.ToString("H:mm:ss:ffff"))
                    System.Diagnostics.Trace.Flush()
                    ' Indexing a missing sheet name throws, so the Catch below is the normal
                    ' not-found path and leaves hiddenSheet as Nothing.
                    hiddenSheet = savedObject.Worksheets(HiddenSheetName)
                    System.Diagnostics.Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
                    System.Diagnostics.Trace.Flush()


                Catch ex As Exception
                    System.Diagnostics.Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
                    System.Diagnostics.Trace.Flush()
                End Try

                If IsNothing(hiddenSheet) Then
                    useInputBox = True
                Else
                    useInputBox = False
                End If

                System.Diagnostics.Trace.WriteLine("    Selecting Forecasting Scenario Cell Range " & Now.ToString("H:mm:ss:ffff"))
                System.Diagnostics.Trace.Flush()

                Dim RangePromptText As String = "Please select Cell Range to copy the selected Parameters." & vbCrLf & vbCrLf & "The Cells(4 rows) will contain Product Name, Market Potential (unchanged), and p and q Parameters."
                ' The final InputBox argument 8 makes Excel return a Range when the user selects
                ' cells, or False when the user cancels.
                If useInputBox Then
                    'If the hidden worksheet cannot be found then the user is presented with an input box.
                    forecastCellAddress = xlApp.InputBox(RangePromptText, "BASS Analysis", Missing.Value, _
                        Missing.Value, Missing.Value, InstallInfo.GetPath(False) & "Dolphin.chm", op, 8)

                Else
                    ' The cell right of the label holds the address text of the forecast block;
                    ' single quotes are removed before that text is resolved to a range.
                    _rngForecast = hiddenSheet.Cells.Find("Forecasting Scenario Cell Range").offset(0, 1)
                    rngBass = GetRangeFromAddress(savedObject, _rngForecast.Value.Replace("'", ""))

                    ' Takes the first column, scanning left to right, whose top cell is empty;
                    ' e.g. with B1 and C1 filled and D1 empty, the proposal is D1:D4 on that
                    ' sheet.
                    For i As Integer = 1 To rngBass.Columns.Count
                        If IsNothing(rngBass.Item(1, i).value) Then
                            forecastCellAddress = "''" & rngBass.Worksheet.Name & "'!" & rngBass.Item(1, i).address.ToString & ":"
                            forecastCellAddress = forecastCellAddress & rngBass.Item(4, i).address.ToString
                            ' Every quote character is stripped, so the sheet-qualified text
                            ' becomes Sheet!D1:D4 before it is resolved.
                            forecastCellAddress = GetRangeFromAddress(savedObject, forecastCellAddress.Replace("'", ""))
                            ValueFound = True
                            Exit For
                        End If
                    Next

                    ' Without an empty column the prompt opens blank; otherwise the found range's
                    ' address is offered as the default.
                    If Not ValueFound Then
                        forecastCellAddress = xlApp.InputBox(RangePromptText, "BASS Analysis", _
                            Nothing, Missing.Value, Missing.Value, _
                            InstallInfo.GetPath(False) & "Dolphin.chm", op, 8)
                    Else
                        forecastCellAddress = xlApp.InputBox(RangePromptText, "BASS Analysis", _
                            forecastCellAddress.address, Missing.Value, Missing.Value, InstallInfo.GetPath(False) & "Dolphin.chm", op, 8)
                    End If

                End If

                If TypeOf forecastCellAddress Is Microsoft.Office.Interop.Excel.Range Then

                    If Not IsNothing(forecastCellAddress) Then
                        System.Diagnostics.Trace.WriteLine("    Copying selected parameters to BASS Template sheet. " & Now.ToString("H:mm:ss:ffff"))
                        System.Diagnostics.Trace.Flush()

                        xlApp.ScreenUpdating = False

                        ' Only a single-column selection is written: row 1 gets the product name,
                        ' row 3 p and row 4 q, and row 2 (market potential) is left as is. A wider
                        ' selection is accepted but nothing is written.
                        If forecastCellAddress.Columns.Count = 1 Then
                            SetCell(forecastCellAddress.Item(1, 1), productName, 10, False, False, 0, False, True, Excel.XlHAlign.xlHAlignCenter, _
                                    Excel.XlHAlign.xlHAlignCenter, "General")
                            SetCell(forecastCellAddress.Item(3, 1), pVal, 10, False, False, 0, False, True, Excel.XlHAlign.xlHAlignCenter, _
                                           Excel.XlHAlign.xlHAlignCenter, "General")
                            SetCell(forecastCellAddress.Item(4, 1), qVal, 10, False, False, 0, False, True, Excel.XlHAlign.xlHAlignCenter, _
                                           Excel.XlHAlign.xlHAlignCenter, "General")
                        End If
                        System.Diagnostics.Trace.WriteLine("    Copied selected parameters to BASS Template sheet. " & Now.ToString("H:mm:ss:ffff"))
                        System.Diagnostics.Trace.Flush()
                    Else
                        Exit Sub
                    End If
                Else

                    ' Here InputBox returned something other than a Range; False is its cancel
                    ' result and ends the method.
                    If forecastCellAddress = False Then
                        Exit Sub
                    End If

                End If

                xlApp.ScreenUpdating = True

            End If
        Catch ex As Exception
            ' Screen updating may have been off when the failure happened, so it is turned back on
            ' before the error is logged and shown.
            If Not IsNothing(xlApp) Then xlApp.ScreenUpdating = True
            System.Diagnostics.Trace.WriteLine("    Exception in BASSAnalogy::RunAnalogy:")
            System.Diagnostics.Trace.WriteLine(ex.ToString())
            System.Diagnostics.Trace.Flush()

            MessageBox.Show(ex.Message, _
                            "RunAnalysis", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Fills X with periods 0 to 20 and Y with the cumulative adopted fraction from the discrete
    ''' Bass recurrence, with Z the fraction not yet adopted; both arrays are reallocated to 21
    ''' elements, discarding whatever was passed in.
    ''' </summary>
    Private Sub CalculateSeries(ByVal p As Double, ByVal q As Double, ByRef X() As Double, ByRef Y() As Double)
        Dim Z(20) As Double
        ReDim X(20)
        ReDim Y(20)

        For j As Integer = 0 To 20
            X(j) = j
            If j = 0 Then
                Y(j) = 0
                ' Period 0 starts with nobody adopted and the whole market remaining.
                Z(j) = 1
            Else
                ' New adoption is innovation on the remaining share (p*Z) plus imitation scaled by
                ' adopters so far (q*Y*Z). With p=0.03 and q=0.38: Y(1)=0.03, Z(1)=0.97,
                ' Y(2)=0.03+0.0291+0.011058=0.070158.
                Y(j) = Y(j - 1) + Z(j - 1) * p + Z(j - 1) * Y(j - 1) * q
                Z(j) = 1 - Y(j)
            End If
        Next
    End Sub

#End Region

End Class
