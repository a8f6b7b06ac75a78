''' <summary>
''' A dialog that gathers settings for a latent class run from the LatentClass object in brains,
''' which must be set before the form loads. It shows one usrLCVariables row per attribute, stacked
''' in a scrolling panel, and keeps the option controls consistent with one another. Init sizes the
''' row array from brains._attrCount, and the load handler calls it itself if the caller has not.
''' Every check box and radio change goes through UpdateControls or linkCriterionButtons. The caller
''' reads the outcome from DialogResult.
''' </summary>
Public Class frmLatentClass

    Private arrVars() As usrLCVariables
    Public brains As LatentClass
    Public numVars As Integer = 0
    Public results As Integer = 0
    Const iTop As Integer = 0
    Const iSize As Integer = 28
    Const iLeft As Integer = 0

    Public Sub Init()
        numVars = CInt(brains._attrCount)
        ' ReDim gives numVars + 1 slots, and the loop below fills only the first numVars, so the
        ' last slot stays Nothing.
        ReDim arrVars(numVars)
        For i As Integer = 0 To numVars - 1
            arrVars(i) = New usrLCVariables()
        Next
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub chkNumSeg_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNumSeg.CheckedChanged
        UpdateControls()
    End Sub

    Private Sub frmLatentClass_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim ii As InstallInfo

        If arrVars Is Nothing Or numVars = 0 Then
            Init()
        End If

        For i As Integer = 0 To numVars - 1
            ' Rows are stacked iSize pixels apart, so row 3 sits at Top = 0 + 28 * 3 = 84.
            arrVars(i).Top = iTop + iSize * i
            arrVars(i).Left = iLeft
            arrVars(i).iNum = i
            arrVars(i).brain = brains
            arrVars(i).lblName.Text = brains.attrNames(i)
            ' Each row takes its own attribute name and data type from brains at the same index i.
            arrVars(i).SetType(brains.dType(i))
            scrPanel.Controls.Add(arrVars(i))
        Next
        UpdateControls()
        NewSeed()
        ii = New InstallInfo()
        HelpProvider4Me.HelpNamespace = InstallInfo.GetPath(False) & "MExl.chm"
    End Sub

    Private Sub UpdateControls()
        ' Each numeric input is enabled only while its check box is ticked.
        numSeg.Enabled = chkNumSeg.Checked

        numStartJ.Enabled = chkStartJ.Checked
        lblSig.Enabled = chkDiscrim.Checked
        numSig.Enabled = chkDiscrim.Checked

        If chkNumSeg.Checked Then
            ' A fixed segment count caps the start value, so numSeg = 4 limits numStartJ to 4;
            ' without it the cap is 100.
            numStartJ.Maximum = numSeg.Value
        Else
            numStartJ.Maximum = 100
        End If

        linkCriterionButtons()
    End Sub

    Private Sub chkStartJ_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkStartJ.CheckedChanged
        UpdateControls()
    End Sub

    Private Sub chkDiscrim_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDiscrim.CheckedChanged
        UpdateControls()
    End Sub

    Private Sub NewSeed()
        Dim rand As System.Random = New System.Random()
        ' Random.Next() can return up to Int32.MaxValue - 1, so numSeed's Maximum must allow that
        ' or the assignment throws.
        numSeed.Value = rand.Next()
    End Sub

    Private Sub numSeg_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numSeg.Validated

    End Sub

    Private Sub numSeg_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numSeg.ValueChanged
        ' If numSeg drops from 5 to 3 while numStartJ is 4, numStartJ becomes 3 and its maximum
        ' becomes 3.
        If numSeg.Value < numStartJ.Value Then
            numStartJ.Value = numSeg.Value
        End If

        numStartJ.Maximum = numSeg.Value
    End Sub

    Private Sub linkCriterionButtons()
        If rbAIC.Checked Then
            ' AIC stores 3 in numCritSelect and any other choice stores 0.
            numCritSelect.Value = 3
        Else
            numCritSelect.Value = 0
        End If
    End Sub


    Private Sub rbAIC_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbAIC.CheckedChanged
        linkCriterionButtons()
    End Sub

    ''' <summary>
    ''' Both radio handlers fire on a single switch, and the repeated call gives the same value.
    ''' </summary>
    Private Sub rbLogLikelihood_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbLogLikelihood.CheckedChanged
        linkCriterionButtons()
    End Sub
End Class
