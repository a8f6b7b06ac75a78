' Checks that the cells of an Excel range hold numbers, scanning the range row by row and, within
' each row, column by column. Both routines apply the same test to each cell: read the displayed
' text, fall back to the stored value for percentages, and treat empty text as blank unless blanks
' are allowed. When a cell fails, they activate its workbook and worksheet, select the cell and
' throw an exception that names its A1 address, so the user is taken to the bad entry. The second
' routine also compares the raw value against inclusive bounds.
Imports Microsoft.Office.Interop
Public Class DataIntegrity
    Public Shared Sub ValidateRange(ByVal xlApp As Excel.Application, ByVal wb As Excel.Workbook, ByVal wks As Excel.Worksheet, ByVal Rng As Excel.Range, Optional ByVal AllowBlank As Boolean = False)

        Dim blError As Boolean = False
        Dim r As Integer
        Dim c As Integer
        Dim strCell As String
        Dim strData As String
        Dim strError As String

        For r = 1 To Rng.Rows.Count
            For c = 1 To Rng.Columns.Count

                strData = Rng.Item(r, c).Text
                ' Percent-formatted text such as "50%" is replaced by the cell's stored value
                ' (0.5), which IsNumeric accepts.
                If (strData.IndexOf("%") <> -1) Then
                    strData = Rng.Item(r, c).Value
                End If
                ' Empty display text counts as blank; with AllowBlank set, the cell passes and the
                ' scan moves on.
                If strData.Length >= 0 And strData = String.Empty Then
                    If AllowBlank = False Then
                        blError = True
                        strError = "Please enter a numeric value. Blank cells are not allowed."
                    End If
                ElseIf (IsNumeric(strData) = False) Then
                    blError = True
                    strError = "Please enter a numeric value. Invalid data."
                End If

                If blError Then
                    If IsNothing(wb) Then
                        ' A worksheet's Parent is its workbook, so a missing workbook argument is
                        ' taken from the range itself.
                        wb = CType(Rng.Worksheet.Parent, Excel.Workbook)
                        If IsNothing(wb) Then
                            Throw New Exception("unable to activate workbook.")
                        End If
                    End If
                    If IsNothing(wks) Then
                        wks = Rng.Worksheet
                        If IsNothing(wks) Then
                            Throw New Exception("Worksheet not available.")
                        End If
                    End If

                    ' The workbook is activated before the sheet, and the sheet before the
                    ' selection, because Excel can only select a cell on the active sheet.
                    wb.Activate()
                    wks.Activate()

                    ' Removing the "$" signs turns an absolute address such as "$B$3" into "B3"
                    ' for the error message.
                    strCell = Rng.Item(r, c).AddressLocal(, , Excel.XlReferenceStyle.xlA1).Replace("$", "")
                    wks.Range(Rng.Item(r, c).AddressLocal(, , Excel.XlReferenceStyle.xlA1).Replace("$", "")).Select()

                    ' The exception carries the cell address and the reason, and it ends the scan
                    ' at the first failing cell.
                    Throw New Exception("Error in cell " & strCell & " : " & strError)

                End If
            Next
        Next

    End Sub

    Public Shared Function IsNumberOutOfRange(ByVal xlApp As Excel.Application, ByVal wb As Excel.Workbook, ByVal wks As Excel.Worksheet, ByVal Rng As Excel.Range, ByVal MinValue As Double, ByVal MaxValue As Double, Optional ByVal AllowBlank As Boolean = False) As Boolean

        'returns true if integer is out of range, false is integer is within range

        Dim blError As Boolean = False
        Dim r As Integer
        Dim c As Integer
        Dim strCell As String
        Dim strData As String
        Dim strError As String

        For r = 1 To Rng.Rows.Count
            For c = 1 To Rng.Columns.Count

                strData = Rng.Item(r, c).Text
                ' Percent-formatted text is swapped for the stored value here, exactly as in
                ' ValidateRange.
                If (strData.IndexOf("%") <> -1) Then
                    strData = Rng.Item(r, c).Value
                End If
                If strData.Length >= 0 And strData = String.Empty Then
                    If AllowBlank = False Then
                        blError = True
                        strError = "Please enter a numeric value. Blank cells are not allowed."
                    End If
                ElseIf (IsNumeric(strData) = False) Then
                    blError = True
                    strError = "Please enter a numeric value. Invalid data."
                Else
                    ' Value2 returns the raw double, without Excel's currency or date conversion,
                    ' so the comparison uses the stored number.
                    Dim dblValue As Double = CDbl(Rng.Item(r, c).Value2)
                    ' Both bounds are inclusive: with MinValue 0 and MaxValue 100, a value of 100
                    ' returns False and a value of 100.5 returns True.
                    If dblValue < MinValue Or dblValue > MaxValue Then
                        Return True
                    Else
                        Return False
                    End If
                End If

                ' A blank or non-numeric cell is reported exactly as ValidateRange reports it: the
                ' cell is activated and selected, and an exception is thrown.
                If blError Then
                    If IsNothing(wb) Then
                        wb = CType(Rng.Worksheet.Parent, Excel.Workbook)
                        If IsNothing(wb) Then
                            Throw New Exception("unable to activate workbook.")
                        End If
                    End If
                    If IsNothing(wks) Then
                        wks = Rng.Worksheet
                        If IsNothing(wks) Then
                            Throw New Exception("Worksheet not available.")
                        End If
                    End If

                    wb.Activate()
                    wks.Activate()

                    strCell = Rng.Item(r, c).AddressLocal(, , Excel.XlReferenceStyle.xlA1).Replace("$", "")
                    wks.Range(Rng.Item(r, c).AddressLocal(, , Excel.XlReferenceStyle.xlA1).Replace("$", "")).Select()

                    Throw New Exception("Error in cell " & strCell & " : " & strError)

                End If
            Next
        Next

    End Function
End Class
