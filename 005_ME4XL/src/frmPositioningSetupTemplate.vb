''' <summary>
''' Shows a positioning-template setup form: the map-type radio buttons and the individual-matrices
''' box decide which count inputs are enabled, and the count inputs are checked against the host
''' Excel row limit. Every CheckedChanged handler calls EnableItems, and both Validating handlers
''' call validRows, which reads the limit through xlApp and stores it in lastMaxRows for the error
''' text. xlApp must be set before any validation runs, and each Validated handler clears its
''' control's error.
''' </summary>
Public Class frmPositioningSetupTemplate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Late-bound Excel application object, used only by validRows.
    ''' </summary>
    Public xlApp
    ''' <summary>
    ''' Row limit found by the latest validRows call, quoted in the respondent error message.
    ''' </summary>
    Private lastMaxRows As Integer
    Private Sub NumericUpDown1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles numResponses.ValueChanged

    End Sub
    Private Sub EnableItems()
        ' A perceptual-only map without individual matrices needs no respondent count or
        ' segmentation data.
        If rbMapPerceptual.Checked And Not cbIndividualMatrices.Checked() Then
            numResponses.Enabled = False
            chkSegmentationData.Enabled = False
        Else
            numResponses.Enabled = True
            chkSegmentationData.Enabled = True
        End If

        If rbMapBoth.Checked Or rbMapPerceptual.Checked Then
            cbIndividualMatrices.Enabled = True
        Else
            ' Unchecked before being disabled so a hidden tick cannot still add rows in validRows.
            cbIndividualMatrices.Checked = False
            cbIndividualMatrices.Enabled = False
        End If
        If rbMapPreference.Checked Then
            numAttributes.Enabled = False
        Else
            numAttributes.Enabled = True
        End If
    End Sub
    Private Sub rbMapPerceptual_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbMapPerceptual.CheckedChanged
        EnableItems()
    End Sub

    Private Sub rbMapPreference_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbMapPreference.CheckedChanged
        EnableItems()
    End Sub

    Private Sub rbMapBoth_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbMapBoth.CheckedChanged
        EnableItems()
    End Sub

    Private Sub cbIndividualMatrices_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbIndividualMatrices.CheckedChanged
        EnableItems()
    End Sub
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        Me.HelpProvider4Me.HelpNamespace = InstallInfo.GetPath(False) & "MExl.chm"
    End Sub
    Private Function validRows() As Boolean
        Dim userRows As Integer = 0
        If (numResponses.Enabled) Then
            userRows += numResponses.Value
        End If
        If (cbIndividualMatrices.Checked) Then
            ' Each respondent's matrix takes attributes plus three rows, e.g. 10 attributes and 5
            ' respondents add (10 + 3) * 5 = 65 rows.
            userRows += (numAttributes.Value + 3) * numResponses.Value
        End If
        If (numAttributes.Enabled) Then
            userRows += numAttributes.Value
        End If
        userRows += 3 'for the segmentation variables and the headers.
        Dim maxRows As Integer
        ' With no open workbook the row count is taken from the version instead, using 1000000 for
        ' 12 and above and 65536 below.
        If (IsNothing(xlApp.ActiveWorkbook)) Then
            Dim version As String = xlApp.Version
            If (Val(version) >= 12) Then
                maxRows = 1000000
            Else
                maxRows = 65536
            End If
        Else
            maxRows = xlApp.Rows.Count
        End If
        lastMaxRows = maxRows
        If (userRows > maxRows) Then
            Return False
        End If
        Return True
    End Function
    Private Sub numResponses_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles numResponses.Validating
        ' To recover, individual matrices are dropped first, attributes are capped at 20000, and
        ' only if the total still fails are respondents reset to 2; e.Cancel keeps focus on the
        ' control.
        If (Not validRows()) Then
            e.Cancel = True
            cbIndividualMatrices.Checked = False
            If (numAttributes.Value > 20000) Then
                numAttributes.Value = 20000
            End If
            If (Not validRows()) Then
                numResponses.Value = 2
            End If
            Me.ErrorProvider1.SetError(numResponses, "More than " & lastMaxRows & " rows in brands and respondents, exceeding limits.")
        End If
        ' This check is separate from the row total and can cancel even when the rows fit.
        If (numResponses.Enabled And cbIndividualMatrices.Checked) Then
            If numResponses.Value > 30 Then
                e.Cancel = True
                Me.ErrorProvider1.SetError(numResponses, "Unable to handle individual matrices for over 30 respondents due to limits in equation lengths.")
            End If
        End If
    End Sub

    Private Sub numResponses_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles numResponses.Validated
        Me.ErrorProvider1.SetError(numResponses, "")
    End Sub

    Private Sub numAttributes_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles numAttributes.Validating
        If (Not validRows()) Then
            e.Cancel = True
            Me.ErrorProvider1.SetError(numAttributes, "Too many total rows in brands and respondents")
        End If
    End Sub

    Private Sub numAttributes_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles numAttributes.Validated
        Me.ErrorProvider1.SetError(numAttributes, "")
    End Sub
End Class
