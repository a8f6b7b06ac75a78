' Loads a tab-separated product table from pq.txt in the install folder, lists its categories and
' products, and previews a 21-period adoption curve for the chosen product's p and q. On load the
' file is parsed into a DataTable. The category combo is then built with two separator entries,
' and their positions are kept in arrSeperatorIndex. Choosing a category filters the product list,
' and choosing a product stores its p and q in the public fields and draws the curve. Both
' selection handlers rewrite the same DefaultView filter, so each sets its own filter before
' reading.
Imports System.IO
Public Class frmBASSEstimateAnalogy

    ''' <summary>
    ''' Public so code outside the form can read the chosen product's parameters. They keep their
    ''' last values when a selection does not match exactly one row.
    ''' </summary>
    Public PValue, QValue As Double
    Dim Productdata As New DataTable()
    ''' <summary>
    ''' Combo positions of the two separator lines. Element 0 is always 1, and element 1 follows the
    ''' CAT1 entries; both are set in FillProductCategory.
    ''' </summary>
    Dim arrSeperatorIndex() As Integer


    Private Sub frmBASSEstimateAnalogy_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The table must exist before the combo is built. Setting the combo's index there fills
        ' the product list that the next line selects from.
        ParseProductFile()
        Call FillProductCategory()
        lstProducts.SelectedIndex = 0
        HelpProvider4Me.HelpNamespace = InstallInfo.GetPath(False) & "MExl.chm"
    End Sub

    Private Sub lstProducts_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstProducts.SelectedIndexChanged

        pboxGraphPreview.Image = Nothing
        ' Quotes are doubled so a product name with an apostrophe stays a valid RowFilter literal.
        ' This filter replaces any category filter left on the view.
        Productdata.DefaultView.RowFilter = "Products='" & Replace(Convert.ToString(lstProducts.SelectedItem), "'", "''") & "'"

        ' If no row or several rows have this name, the preview stays blank and p and q are
        ' unchanged.
        If Productdata.DefaultView.Count = 1 Then

            ' Columns hold strings, so the text is converted to Double on assignment.
            PValue = Productdata.DefaultView.Item(0).Row("p").ToString
            QValue = Productdata.DefaultView.Item(0).Row("q").ToString

            lblPQValue.Text = "  p = " & PValue & ", q = " & QValue
            Call PlotPreviewGraph(PValue, QValue)
        End If

    End Sub
    Private Sub cmbProductCategory_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbProductCategory.SelectedIndexChanged

        lstProducts.Items.Clear()
        pboxGraphPreview.Image = Nothing
        ' Index 0 is All Category, and it lists every row's third column, the product name.
        If cmbProductCategory.SelectedIndex = 0 Then

            For i As Integer = 0 To Productdata.Rows.Count - 1
                lstProducts.Items.Add(Productdata.Rows(i).Item(2))
            Next
        Else

            ' Entries between the two separators are CAT1 values, and entries after the second are
            ' CAT2 values. Selecting a separator itself matches neither branch and leaves the list
            ' empty.
            If cmbProductCategory.SelectedIndex > arrSeperatorIndex(0) And cmbProductCategory.SelectedIndex < arrSeperatorIndex(1) Then

                Productdata.DefaultView.Sort = "CAT1"
                Productdata.DefaultView.RowFilter = "CAT1='" & Replace(Convert.ToString(cmbProductCategory.SelectedItem), "'", "''") & "'"
                If Productdata.DefaultView.Count > 0 Then
                    For i As Integer = 0 To Productdata.DefaultView.Count - 1
                        lstProducts.Items.Add(Productdata.DefaultView.Item(i).Row("Products").ToString)
                    Next
                End If
            ElseIf cmbProductCategory.SelectedIndex > arrSeperatorIndex(1) Then
                Productdata.DefaultView.Sort = "CAT2"

                Productdata.DefaultView.RowFilter = "CAT2='" & Replace(Convert.ToString(cmbProductCategory.SelectedItem), "'", "''") & "'"
                If Productdata.DefaultView.Count > 0 Then
                    For i As Integer = 0 To Productdata.DefaultView.Count - 1
                        lstProducts.Items.Add(Productdata.DefaultView.Item(i).Row("Products").ToString)
                    Next
                End If
            End If
        End If
        ' The list is sorted after filling, so the first item, selected next, is alphabetically
        ' first and triggers the preview.
        lstProducts.Sorted = True
        If lstProducts.Items.Count > 0 Then
            lstProducts.SelectedIndex = 0
        End If
    End Sub

    Private Sub PlotPreviewGraph(ByVal p As Double, ByVal q As Double)

        Dim arrXAxis(20) As Double
        Dim arrYAxis(20) As Double
        Dim arrProb(20) As Double

        Dim clsLineGraph As New BASSLineGraph()
        ' Builds the points t = 0 to 20, where each step adds the remaining share times (p + q
        ' times the cumulative share). For p = 0.03 and q = 0.38, t=1 gives 0.03, and t=2 gives
        ' 0.03 + 0.97*0.03 + 0.97*0.03*0.38 = 0.070158.
        For ctr As Integer = 0 To arrXAxis.Length - 1

            arrXAxis(ctr) = ctr

            If ctr = 0 Then
                arrYAxis(ctr) = 0
                arrProb(ctr) = 1
            Else
                'Cr(t)=Pr(t)*(p+q*Cr(t-1))
                arrYAxis(ctr) = arrYAxis(ctr - 1) + arrProb(ctr - 1) * p + arrProb(ctr - 1) * arrYAxis(ctr - 1) * q
                'Pr(t)=1-Cr(t)
                arrProb(ctr) = 1 - arrYAxis(ctr)
            End If
        Next

        clsLineGraph.Height = pboxGraphPreview.Height
        clsLineGraph.Width = pboxGraphPreview.Width
        clsLineGraph.XSlice = 4
        clsLineGraph.YSlice = 10
        ' XScale covers the 20 periods and YScale covers the cumulative fraction, which stays
        ' between 0 and 1 for shares in that range.
        clsLineGraph.XScale = 20
        clsLineGraph.YScale = 1

        clsLineGraph.InitializeGraph()
        clsLineGraph.XAxis = arrXAxis
        clsLineGraph.YAxis = arrYAxis
        clsLineGraph.CreateGraph()
        Dim graph As Bitmap = clsLineGraph.GetGraph
        pboxGraphPreview.Image = graph


    End Sub
    Private Sub ParseProductFile()
        Dim strData As String
        Dim strImportFile As String

        'reading data from the file stored in application directory
        strImportFile = InstallInfo.GetPath(False) & "pq.txt"

        Dim inStream As New StreamReader(strImportFile)

        Try
        If Not IsNothing(inStream) Then

            ' Any line containing CAT1, in any letter case, defines the columns from its
            ' tab-separated names, and every other line becomes a row. Other code relies on the
            ' names CAT1, CAT2, Products, p and q, and on CAT1, CAT2 and the product name being
            ' the first three columns.
            Do
                strData = inStream.ReadLine.Trim
                If InStr(strData, "CAT1", CompareMethod.Text) <> 0 Then
                    Dim arrCreateColumns As String() = Split(strData.Trim, vbTab, -1, CompareMethod.Text)
                    For ctr As Integer = 0 To arrCreateColumns.Length - 1
                        Productdata.Columns.Add(New DataColumn(arrCreateColumns(ctr)))
                    Next
                Else
                    ImportLine(strData.Trim)
                End If

            Loop Until inStream.Peek = -1
            inStream.Close()
            ' Setting the reader to Nothing stops the Finally block from closing it a second time.
            ' On an exception, Finally closes it instead.
            inStream = Nothing

        End If
        Finally
            If inStream IsNot Nothing Then inStream.Close()
        End Try
    End Sub

    Private Sub ImportLine(ByVal LineText As String)
        Dim Row As DataRow = Productdata.NewRow()
        Dim Values As String() = Split(LineText, vbTab, -1, CompareMethod.Text)
        PutValuesInRow(Row, Values)
        Productdata.Rows.Add(Row)

    End Sub

    Private Function PutValuesInRow(ByVal row As DataRow, ByVal values As String()) As DataRow
        For Each column As DataColumn In row.Table.Columns
            ' Values are matched to columns by position, and fields beyond the column count are
            ' ignored.
            SetColumnValue(row, column, values(column.Ordinal))
        Next
        Return row
    End Function


    Private Sub SetColumnValue(ByVal row As DataRow, ByVal column As DataColumn, ByVal Value As Object)
        ' Blank or whitespace-only fields are stored as DBNull rather than empty text.
        If Value.ToString.Trim.Length = 0 Then
            row(column) = DBNull.Value
        Else
            row(column) = Convert.ChangeType(Value, column.DataType)
        End If
    End Sub


    Private Sub FillProductCategory()
        Dim ctr, RowCount As Integer
        Dim current As String = ""
        Dim strSeperator As String = "------------------------------"

        Dim arrUniqueCAT2 As New ArrayList()

        RowCount = 0
        cmbProductCategory.BeginUpdate()
        cmbProductCategory.Items.Add("All Category")
        cmbProductCategory.Items.Add(strSeperator)
        ReDim arrSeperatorIndex(0)
        arrSeperatorIndex(0) = 1

        'CAT1 Add to the category ComboBox 
        Productdata.DefaultView.Sort = "CAT1"
        cmbProductCategory.Tag = "CAT1"
        For ctr = 0 To Productdata.Rows.Count - 1

            ' A CAT1 value is added whenever it differs from the previous row's value in file
            ' order. RowCount counts the entries added.
            If current <> Productdata.Rows(ctr).Item(0) Then
                cmbProductCategory.Items.Add(Productdata.Rows(ctr).Item(0))
                current = Productdata.Rows(ctr).Item(0)
                RowCount = RowCount + 1
            End If
        Next

        ReDim Preserve arrSeperatorIndex(arrSeperatorIndex.Length)
        ' The second separator's index is the two leading entries plus RowCount. For example, with
        ' CAT1 entries at 2 to 4, the separator sits at 5.
        arrSeperatorIndex(arrSeperatorIndex.Length - 1) = RowCount + 2
        cmbProductCategory.Items.Add(strSeperator)

        'CAT2 -Add to the category ComboBox 
        Productdata.DefaultView.Sort = "CAT2"
        cmbProductCategory.Tag = "CAT2"
        For ctr = 0 To Productdata.Rows.Count - 1

            ' Each CAT2 value is checked against all earlier ones, so it appears only once.
            If Not arrUniqueCAT2.Contains(Productdata.Rows(ctr).Item(1)) Then
                cmbProductCategory.Items.Add(Productdata.Rows(ctr).Item(1))
                arrUniqueCAT2.Add(Productdata.Rows(ctr).Item(1))
            End If
        Next

        cmbProductCategory.EndUpdate()
        If cmbProductCategory.Items.Count > 0 Then
            ' Selecting index 0 raises the category handler, which lists every product.
            cmbProductCategory.SelectedIndex = 0
        End If

    End Sub

End Class
