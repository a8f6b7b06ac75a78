' Builds a new Excel workbook laid out as a GE template after the user chooses how to size it.
' CreateTemplate keeps the Excel application, shows a setup dialog, and then shows either an
' interactive or a simple dialog. The chosen item, horizontal factor, vertical factor and weight
' counts go into shared fields, and StartCreation is called. StartCreation creates the workbook,
' keeps one visible sheet plus a hidden sheet, runs the formatting routines and writes the cell
' ranges to the hidden sheet. Helpers resolve "Sheet!Cell" addresses, clean sheet names and locate
' the background bitmap.
Imports ME4XL.Conjoint
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic
Imports PLUSManaged
Imports [Interface] = MEXLgui.Interface

Partial Public Class GEAnalysis

    ''' <summary>
    ''' Splits at the last "!", so "GE Template!B2:C4" gives sheet "GE Template" and range "B2:C4".
    ''' With no "!", LastIndexOf returns -1 and Substring throws.
    ''' </summary>
    Private Function GetRangeFromAddress(ByVal wb As Excel.Workbook, ByVal sRngAddress As String) As Excel.Range
        Dim sSheetName As String = sRngAddress.Substring(0, sRngAddress.LastIndexOf("!"))
        Dim wks As Excel.Worksheet = CType(wb.Worksheets(sSheetName), Excel.Worksheet)

        Dim sCellAddress As String = sRngAddress.Substring(sRngAddress.LastIndexOf("!") + 1, sRngAddress.Length - (sRngAddress.LastIndexOf("!") + 1))
        Dim rng As Excel.Range = wks.Range(sCellAddress, Type.Missing)
        Return rng
    End Function

    ''' <summary>
    ''' Joins the folder reported by InstallInfo.GetPath(False) with a fixed bitmap file name.
    ''' </summary>
    Private Function GetImagePath() As String

        '04-08-2011: GE Colors
        Dim imgPath As String = InstallInfo.GetPath(False) & "GEbackground.bmp"

        Return imgPath
    End Function

    ''' <summary>
    ''' Strips characters Excel rejects in sheet names and cuts the result to Excel's 31-character
    ''' limit, so "Q1/Q2 [draft]" becomes "Q1Q2 draft".
    ''' </summary>
    Private Function GetValidWorkSheetName(ByVal str As String) As String
        str = str.Replace("/", "")
        str = str.Replace("\", "")
        str = str.Replace("?", "")
        str = str.Replace("*", "")
        str = str.Replace("[", "")
        str = str.Replace("]", "")

        If str.Length > 31 Then
            str = str.Substring(0, 31)
        End If
        Return str
    End Function

    ''' <summary>
    ''' Cancelling any dialog returns without creating a workbook. Exceptions are traced and shown
    ''' in a message box rather than rethrown.
    ''' </summary>
    Public Sub CreateTemplate(ByRef applicationObject As Object)

        Try
            Trace.WriteLine("    CreateTemplate:  Entered " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()

            xlApp = applicationObject
            Dim frmSetupTmpl As New frmGESetupTemplate

            If (frmSetupTmpl.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                If frmSetupTmpl.bInterActiveAssistant Then
                    'Call the new interactive creation form here
                    Trace.WriteLine("    Show interactive assistant wizard " & Now.ToString("H:mm:ss:ffff"))
                    Trace.Flush()

                    ' The form is kept in a field because StartCreation checks it when naming the
                    ' sheet.
                    frmIATmpl = New frmGEInteractiveTemplate
                    If (frmIATmpl.ShowDialog() = Windows.Forms.DialogResult.OK) Then

                        iItems = frmIATmpl.SelItems.Items
                        iHorFactors = frmIATmpl.SelHorFactors.HorizontalFactors
                        iVerFactors = frmIATmpl.SelVerFactors.VerticalFactors
                        iWeights = frmIATmpl.SelWeights.Weights
                    Else
                        Exit Sub
                    End If
                Else
                    'call the old simple creation form here
                    Trace.WriteLine("    Show simple template creation form " & Now.ToString("H:mm:ss:ffff"))
                    Trace.Flush()

                    frmSimpleTmpl = New frmGESimpleTemplate
                    If (frmSimpleTmpl.ShowDialog() = Windows.Forms.DialogResult.OK) Then

                        iItems = frmSimpleTmpl.num_Items.Value
                        iHorFactors = frmSimpleTmpl.num_HorFactors.Value
                        iVerFactors = frmSimpleTmpl.num_VerFactors.Value
                        iWeights = frmSimpleTmpl.num_Weights.Value
                    Else
                        Exit Sub
                    End If
                End If

                'do this for interactive and for simple template
                StartCreation()

            End If
        Catch ex As Exception
            Trace.WriteLine("    Exception in GEAnalysis::CreateTemplate:")
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub StartCreation()

        Trace.WriteLine("    About to add workbook " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        ' Screen updating is off while the workbook is built, and the Finally block turns it back
        ' on even if a step fails.
        xlApp.ScreenUpdating = False
        Try
        Try
            wb = xlApp.Workbooks.Add
        Catch ex4 As Exception
            Trace.WriteLine("    Failed adding workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.WriteLine(ex4.ToString)
            Trace.Flush()
            ' Rethrows, so CreateTemplate's handler reports the failure after the Finally block
            ' restores screen updating.
            Throw
        End Try
        Trace.WriteLine("    Added workbook " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        Dim index As Integer
        ' Deletes from the highest index down because each deletion shifts later indices. A
        ' workbook with 3 sheets deletes sheet 3, then sheet 2, leaving only sheet 1.
        For index = wb.Worksheets.Count To 2 Step -1
            wb.Worksheets(index).Delete
        Next

        wks = wb.Sheets(1)

        Trace.WriteLine("    Found worksheet for template " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        ' When reached from CreateTemplate, one of the form fields has already been assigned, so
        ' the sheet is named "GE Template".
        If (IsNothing(frmIATmpl) And IsNothing(frmSimpleTmpl)) Then
            wks.Name = "GE Data"
        Else
            wks.Name = "GE Template"

        End If

        Trace.WriteLine("    Modified worksheet for template " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        ' Adding a sheet makes a new one, and the new sheet is renamed and hidden right away.
        wks_Hidden = wb.Worksheets.Add
        Trace.WriteLine("    Found worksheet for hidden sheet " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        wks_Hidden.Name = HiddenSheetName
        wks_Hidden.Visible = Excel.XlSheetVisibility.xlSheetHidden
        Trace.WriteLine("    Modified worksheet for hidden sheet " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

		' Adjust the first column to facilitate visibility
        wks.Columns("A:A").ColumnWidth = 2
        wks_Hidden.Columns("A:A").ColumnWidth = 2


        FormatHorFactors()
        FormatVerFactors()
        FormatMarketSize()


        ' Runs last, once both sheets exist and formatting is done.
        WriteCellRanges(wks_Hidden, cellRng)
        Finally
        xlApp.ScreenUpdating = True
        End Try

    End Sub

End Class
