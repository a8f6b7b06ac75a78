''' <summary>
''' Shows saved latent class search results as rows the user can tick. Init sizes the row array from
''' the search object's saved count. Load fills each row from that object's result arrays, reading
''' three integers per result from searchIResults, and stacks the rows in the panel. DumpSelection
''' then returns each row's tick and segment count.
''' </summary>
Public Class frmLatentChooseResults
    Dim arrResults As usrLCResult()
    Public results As Integer = 0
    Const iTop As Integer = 0
    Const iSize As Integer = 20
    Const iLeft As Integer = 0

    Public brains As LatentClass

    Public Sub Init()
        If brains.bUseAIC Then
            Me.lblIndex.Text = "Index (AIC)"
        Else
            Me.lblIndex.Text = "Index (2LL)"
        End If
        results = brains.nSave
        ReDim arrResults(results)
        For i As Integer = 0 To results - 1
            arrResults(i) = New usrLCResult
        Next
    End Sub

    ''' <summary>
    ''' Both caller arrays need at least results elements; segment counts come back parsed from the
    ''' row labels that Load filled.
    ''' </summary>
    Public Sub DumpSelection(ByRef selected() As Boolean, ByRef classes() As Integer)
        For i As Integer = 0 To results - 1
            selected(i) = arrResults(i).chkReport.Checked
            classes(i) = CInt(arrResults(i).lblSegs.Text)
        Next
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub frmLatentChooseResults_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Init runs here only if results is already above zero; otherwise the rows must come from
        ' an earlier Init call.
        If arrResults Is Nothing And results > 0 Then Init()
        Dim params As Integer

        For i As Integer = 0 To results - 1
            params = brains.searchIResults(i * 3)
            If i = 0 Then arrResults(i).chkReport.Checked = True
            ' Rows sit 20 pixels apart, so the row at i = 2 has Top 40.
            arrResults(i).Top = iTop + iSize * i
            arrResults(i).Left = iLeft
            arrResults(i).lblProb.Text = brains.searchDResults(i).ToString("F")
            ' For example, 3 segments with numParams 4 gives 2 + 12 = 14 parameters.
            arrResults(i).lblParams.Text = CStr(params - 1 + brains.numParams * params)
            arrResults(i).lblSegs.Text = CStr(params)
            arrResults(i).lblCycles.Text = CStr(brains.searchIResults((i) * 3 + 1))
            arrResults(i).lblDupes.Text = CStr(brains.searchIResults((i) * 3 + 2))
            Me.scrPanel.Controls.Add(arrResults(i))
        Next

        Me.HelpProvider4Me.HelpNamespace = InstallInfo.GetPath(False) + "MExl.chm"
    End Sub
End Class
