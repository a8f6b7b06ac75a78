''' <summary>
''' Dialog that shows how much variance each factor explains, read from a text file, and lets the
''' user pick how many factors to keep. InitData fills the list and the caller's arrays. The file's
''' first line gives the recommended count, which sets numFactors, and the later row with that
''' number starts out selected. Selecting a row then sets numFactors to that row's number.
''' </summary>
Public Class frmFactor
    Inherits System.Windows.Forms.Form
    Public wks
    Public Sub InitData(ByVal theFactFile As String, _
                        ByRef var() As Double, _
                        ByRef cumvar() As Double)
        Dim fnum As Integer = FreeFile()
        Dim ln As String
        FileClose(fnum)
        FileOpen(fnum, theFactFile, OpenMode.Input, OpenAccess.Read)
        Try
        Dim line As Integer = 0
        Do While Not EOF(fnum)
            ln = LineInput(fnum)
            Dim newItem As ListViewItem
            Dim subItems(2) As String
            If line = 0 Then
                lstFactors.Columns.Clear()
                lstFactors.Columns.Add("#", 60, HorizontalAlignment.Left)
                lstFactors.Columns.Add("Variance Explained", 120, HorizontalAlignment.Left)
                lstFactors.Columns.Add("Cumulative Variance Explained", 120, HorizontalAlignment.Left)
                Do While lstFactors.Items.Count > 0
                    Call lstFactors.Items.RemoveAt(0)
                Loop
                ' The first line must be a whole number that fits numFactors' allowed range, or
                ' CInt or the Value setter throws.
                numFactors.Value = CInt(ln)
                numRecommend.Text = ln.Trim
            Else
                Dim l As String = Trim(ln)
                ' Each later line needs three space-separated fields: "1  0.45  0.45" gives
                ' variance "0.45" and cumulative "0.45". The leading field is dropped, because the
                ' counter supplies the row number. With fewer than three fields, IndexOf returns
                ' -1 and Substring throws.
                Dim varexpl As String = l.Substring(l.IndexOf(" "))
                varexpl = Trim(varexpl)
                Dim cumexpl As String = varexpl.Substring(varexpl.IndexOf(" "))
                cumexpl = Trim(cumexpl)
                varexpl = varexpl.Substring(0, varexpl.IndexOf(" "))

                subItems(0) = CStr(line)
                subItems(1) = varexpl
                subItems(2) = cumexpl

                newItem = New ListViewItem(subItems)
                If line = numFactors.Value Then
                    newItem.Selected = True
                End If
                Call lstFactors.Items.Add(newItem)
                ' Arrays are indexed by file line, so element 0 stays unset and each array needs
                ' at least as many elements as the file has lines.
                var(line) = CDbl(varexpl)
                cumvar(line) = CDbl(cumexpl)
            End If
            line += 1
        Loop

        Finally
        ' Runs even when parsing throws, so the file number is released.
        Call FileClose(fnum)
        End Try

    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        HelpProvider4Me.HelpNamespace = InstallInfo.GetPath(False) + "MExl.chm"
        MyBase.OnLoad(e)
    End Sub

    Private Sub lstFactors_SelectedIndexChanged1(ByVal sender As System.Object, _
                                                 ByVal e As System.EventArgs)

        Dim i As Integer = 0
        For i = 0 To lstFactors.Items.Count - 1
            If lstFactors.Items(i).Selected Then numFactors.Value = i + 1
        Next i
        Trace.WriteLine("            Selected " + CStr(i) + " factors...")
        Trace.Flush()

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

    End Sub

    Private Sub txtRecommendation_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub lstFactors_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstFactors.SelectedIndexChanged

        Dim i As Integer = 0
        For i = 0 To lstFactors.Items.Count - 1
            ' The first selected row decides, and row i maps to i+1 to match its # column.
            If lstFactors.Items(i).Selected Then
                numFactors.Value = i + 1
                Exit For
            End If
        Next i

    End Sub
End Class
