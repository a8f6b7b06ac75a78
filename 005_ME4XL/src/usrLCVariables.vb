' A user control for editing the settings of one variable, selected by iNum, inside a shared
' LatentClass object. SetType loads a data type and its parameters from brain into the controls.
' UpdateItems runs from SetType and whenever the combo selection changes. It shows the matching
' parameter boxes and writes the data type and model type back into brain. The Validating handlers
' parse the text boxes into brain's arrays, and the Validated handlers clear the error marks. Both
' iNum and brain must be set before any of this runs.
Option Explicit On
Public Class usrLCVariables

    ''' <summary>
    ''' Index into every per-variable array of brain that this control reads or writes.
    ''' </summary>
    Public iNum As Integer
    Public brain As LatentClass

    Private Sub cmbType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbType.SelectedIndexChanged

        Call UpdateItems()

    End Sub
    ''' <summary>
    ''' Setting SelectedItem raises SelectedIndexChanged only when the selection actually changes,
    ''' so UpdateItems is also called directly at the end.
    ''' </summary>
    Public Sub SetType(ByVal type As ME4XL.LatentClass.DataType)


        If type = LatentClass.DataType.Discrete Then
            Me.cmbType.SelectedItem = "Discrete"
            Me.txtParam1.Text = CStr(brain.dRange(iNum))
        ElseIf type = LatentClass.DataType.Ignore Then
            Me.cmbType.SelectedItem = "Ignore"
        ElseIf type = LatentClass.DataType.Real Then
            Me.cmbType.SelectedItem = "Real Scalar"
            Me.txtParam1.Text = CStr(brain.dZero(iNum))
            Me.txtParam2.Text = CStr(brain.dError(iNum))
        Else
            Me.cmbType.SelectedItem = "Real Continuous"
            Me.txtParam1.Text = CStr(brain.dError(iNum))
        End If
        Call UpdateItems()
    End Sub
    ''' <summary>
    ''' The Else branch handles "Real Continuous", but also any other selection, including none at
    ''' all.
    ''' </summary>
    Private Sub UpdateItems()

        If Me.cmbType.SelectedItem = "Ignore" Then
            Me.lblParam1.Visible = False
            Me.txtParam1.Visible = False
            Me.lblParam2.Visible = False
            Me.txtParam2.Visible = False
            brain.dType(iNum) = LatentClass.DataType.Ignore
            brain.mType(iNum) = LatentClass.ModelType.Ignore
        ElseIf Me.cmbType.SelectedItem = "Discrete" Then
            Me.lblParam1.Visible = True
            Me.txtParam1.Visible = True
            Me.lblParam2.Visible = False
            Me.txtParam2.Visible = False
            Me.lblParam1.Text = "Levels"
            Me.txtParam1.Text = CStr(brain.dRange(iNum))
            brain.dType(iNum) = LatentClass.DataType.Discrete
            brain.mType(iNum) = LatentClass.ModelType.Single_multinomial
        ElseIf Me.cmbType.SelectedItem = "Real Scalar" Then
            Me.lblParam1.Visible = True
            Me.txtParam1.Visible = True
            Me.lblParam2.Visible = True
            Me.txtParam2.Visible = True
            Me.lblParam1.Text = "Zero Pt."
            Me.lblParam2.Text = "Rel. Err."
            Me.txtParam1.Text = CStr(brain.dZero(iNum))
            Me.txtParam2.Text = CStr(brain.dError(iNum))
            brain.dType(iNum) = LatentClass.DataType.Real
            ' A variable flagged as having missing values gets the _cm normal model; otherwise it
            ' gets _cn.
            If brain.flagMissing(iNum) Then brain.mType(iNum) = LatentClass.ModelType.Single_normal_cm Else brain.mType(iNum) = LatentClass.ModelType.Single_normal_cn
        Else
            Me.lblParam1.Visible = True
            Me.txtParam1.Visible = True
            Me.lblParam2.Visible = False
            Me.txtParam2.Visible = False
            Me.lblParam1.Text = "Error"
            Me.txtParam1.Text = CStr(brain.dError(iNum))
            brain.dType(iNum) = LatentClass.DataType.Location
            If brain.flagMissing(iNum) Then brain.mType(iNum) = LatentClass.ModelType.Single_normal_cm Else brain.mType(iNum) = LatentClass.ModelType.Single_normal_cn
        End If

    End Sub

    Private Sub txtParam2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtParam2.Validated
        Me.ErrorProvider1.SetError(txtParam2, "")
    End Sub

    ''' <summary>
    ''' Non-numeric text cancels the focus change and leaves dError unchanged.
    ''' </summary>
    Private Sub txtParam2_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtParam2.Validating
        Try
            brain.dError(iNum) = CDbl(Me.txtParam2.Text)
        Catch
            e.Cancel = True
            Me.ErrorProvider1.SetError(txtParam2, "Must be a number")
        End Try
    End Sub

    Private Sub txtParam1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtParam1.Validated
        Me.ErrorProvider1.SetError(txtParam1, "")
    End Sub

    Private Sub txtParam1_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtParam1.Validating
        Try
            ' Integer check: "3" gives CInt 3 equal to CDbl 3 and is stored, while "3.5" gives
            ' CInt 4 against 3.5 and is rejected.
            If Me.cmbType.SelectedItem = "Discrete" Then
                If CInt(Me.txtParam1.Text) <> CDbl(Me.txtParam1.Text) Then
                    e.Cancel = True
                    Me.ErrorProvider1.SetError(txtParam1, "Must be an integer")
                Else
                    brain.dRange(iNum) = CInt(Me.txtParam1.Text)
                End If
            ElseIf Me.cmbType.SelectedItem = "Real Scalar" Then
                brain.dZero(iNum) = CDbl(Me.txtParam1.Text)
            ElseIf Me.cmbType.SelectedItem = "Real Continuous" Then
                brain.dError(iNum) = CDbl(Me.txtParam1.Text)
            End If
        Catch ex As Exception
            e.Cancel = True
            Me.ErrorProvider1.SetError(txtParam1, "Must be a number")
        End Try
    End Sub
End Class
