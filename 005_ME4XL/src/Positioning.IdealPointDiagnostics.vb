' Reads a keyword-per-line text file of ideal point model results into share, recovery and
' diagnostic arrays, then writes those arrays onto a worksheet as three grids.
' getPositioningDataFromFixFold must run first, because it allocates and fills the arrays that
' AddIdealPointDiagnostics then indexes. Both calls take ns and nrw, which must match between
' them. Warnings are only traced, while any Error line makes the read fail with an exception.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic


Partial Public Class Positioning

    Public Sub getPositioningDataFromFixFold(ByRef applicationObject As Object, ByVal filename As String, ByRef prefDS As DataScreening, ByVal ns As Integer, _
                                             ByVal nrw As Integer, ByVal ndim As Integer, ByRef obsShares As System.Array, ByRef modelShares As System.Array, _
                                             ByRef prefRecovery As System.Array, ByRef diagnostics As System.Array)


        ''fold by column
        Dim errString As String, warnString As String
        Dim nTokens As Integer
        Dim line As String = ""
        Dim nRecordsMax As Integer
        Dim tok As String = ""
        Dim stressTitle As String = ""

        Dim tokens() As String
        Dim i As Integer

        errString = ""
        warnString = ""
        nTokens = 0

        nRecordsMax = 0

        ' Shares are read 1-based (1 to ns), recovery 1-based (1 to nrw) and the seven diagnostics
        ' 0-based, as AddIdealPointDiagnostics reads them. Each line of the file is a keyword and
        ' its values.
        obsShares = Array.CreateInstance(GetType(Double), ns + 1)
        modelShares = Array.CreateInstance(GetType(Double), ns + 1)
        prefRecovery = Array.CreateInstance(GetType(Double), nrw + 1)
        diagnostics = Array.CreateInstance(GetType(Double), 7)
        Using reader As New IO.StreamReader(filename)
            Do While reader.Peek() >= 0
                line = reader.ReadLine()
                ' Only spaces separate values, so a tab-separated line stays one token and its
                ' values are never read.
                tokens = line.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                nTokens = tokens.Length
                If nTokens = 0 Then Continue Do
                ' Counts every non-blank line, unrecognised keywords included; the count is used
                ' only in the trace message.
                nRecordsMax += 1
                tok = tokens(0)
                ' Value i of a line goes to slot i of a share or recovery array, or slot i-1 of
                ' diagnostics. Values beyond ns, nrw or seven are ignored, and missing ones stay
                ' 0. For example, "ObservedShares 0.2 0.3" with ns = 3 fills slots 1 and 2 and
                ' leaves slot 3 at 0.
                For i = 1 To nTokens - 1
                    Select Case tok
                        Case "Diagnostics"
                            ' Invariant-culture parsing needs a decimal point whatever the machine
                            ' locale, and a non-numeric value throws here.
                            If i <= 7 Then diagnostics(i - 1) = Double.Parse(tokens(i), Globalization.CultureInfo.InvariantCulture)
                        Case "ObservedShares"
                            If i <= ns Then obsShares(i) = Double.Parse(tokens(i), Globalization.CultureInfo.InvariantCulture)
                        Case "ModelShares"
                            If i <= ns Then modelShares(i) = Double.Parse(tokens(i), Globalization.CultureInfo.InvariantCulture)
                        Case "Recovery"
                            If i <= nrw Then prefRecovery(i) = Double.Parse(tokens(i), Globalization.CultureInfo.InvariantCulture)
                    End Select
                Next
                ' A later Stress line replaces an earlier one and keeps its keyword. Warning and
                ' Error text has the keyword removed and is appended line by line.
                Select Case tok
                    Case "Stress"
                        stressTitle = line
                    Case "Warning"
                        warnString &= line.Substring(tok.Length).Trim() & vbCrLf
                    Case "Error"
                        errString &= line.Substring(tok.Length).Trim() & vbCrLf
                End Select
            Loop
        End Using
        Trace.WriteLine("    FixFold output: " & nRecordsMax & " records, " & stressTitle)
        Trace.Flush()
        If warnString <> "" Then
            Trace.WriteLine("    FixFold warning: " & warnString)
            Trace.Flush()
        End If
        If errString <> "" Then
            ' Raised only after the whole file has been read, so every Error line appears in the
            ' message.
            Throw New Exception("The ideal point model could not be computed: " & errString)
        End If

    End Sub


    Public Sub AddIdealPointDiagnostics(ByRef wks As Object, ByVal startline As Integer, ByRef prefDS As DataScreening, _
                                 ByVal ns As Integer, ByVal nrw As Integer, _
                                 ByRef modelShares As System.Array, _
                                 ByRef prefRecovery As System.Array, _
                                 ByRef diagnostics As System.Array)

        Dim i As Integer
        Dim names() As String = {"Percentage of Preference Order Recovery", "Index of Intermixedness", "Average Product Moment Correlation", _
                                 "Spearman Rank Correlation", "Degeneracy Index 1", "Degeneracy Index 2", "Degeneracy Index 3"}

        Call FormatGrid(wks, startline, 2, 7, 1, "Ideal Point Diagnostics", "Measures of fit (the higher the better) and degeneracy (the closer to zero the better) for the ideal point model.", 0, "", "")

        ' Removing this row shifts the rows below up, so the seven diagnostics begin at
        ' startline+2 and fill rows startline+2 to startline+8.
        wks.Rows(startline + 2).Delete()
        For i = 0 To 6
            wks.Cells(startline + 2 + i, 2).Value = names(i)
            wks.Cells(startline + 2 + i, 3).Value = diagnostics(i)

            ' The first diagnostic is a fraction shown as a percentage; the others use three
            ' decimals.
            If i = 0 Then
                wks.Cells(startline + 2 + i, 3).NumberFormat = "0.00%"
            Else
                wks.Cells(startline + 2 + i, 3).NumberFormat = "0.000"
            End If
        Next i

        'first preference information
        Call FormatGrid(wks, startline + 11, 2, 1, ns, "Preference Shares", "Preference shares recovered by the model", 0, "Preference Shares.", "Items")
        ' Share i goes in column 2+i, so share 1 is in column C. Item titles are on row
        ' startline+13 and the values on row startline+14.
        wks.Cells(startline + 14, 2).Value = "Preference shares recovered by the model"

        'looping columns:
        For i = 1 To ns
            wks.Cells(startline + 13, 2 + i).Value = prefDS.ColumnTitles(i)
            wks.Cells(startline + 14, 2 + i).Value = modelShares(i)
            wks.Cells(startline + 14, 2 + i).NumberFormat = "0.00%"
        Next

        ' This grid starts at startline+17, below the share rows, and its values begin at
        ' startline+20.
        Call FormatGrid(wks, startline + 17, 2, nrw, 1, "Preference Order Recovery", "Percentage of original preferenced orders correctly recovered by the ideal-point model, per respondent.", 0, "Respondents", "Preference")
        wks.Cells(startline + 19, 3).Value = "Preference order recovery"

        For i = 0 To nrw - 1
            ' The loop counter is 0-based but the arrays and RowTitles are 1-based. Respondent k
            ' lands on row startline+19+k, so with nrw = 2 the rows are startline+20 and
            ' startline+21.
            wks.Cells(startline + 20 + i, 2).Value = prefDS.RowTitles(i + 1)
            wks.Cells(startline + 20 + i, 3).Value = prefRecovery(i + 1)
            wks.Cells(startline + 20 + i, 3).NumberFormat = "0.000"
        Next

    End Sub


End Class
