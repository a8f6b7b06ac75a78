' Shows the saved analysis-template options and checks the input for base revenue. Each time the
' form becomes visible, it reads numeric settings from the active workbook's hidden sheet through
' ConjointUtility. It then sets each checkbox: -999 selects the default, 0 unchecks and 1 checks.
' setApplicationObject must be called before the form is shown, because the visibility handler
' reads applicationObject.ActiveWorkbook. The base revenue field is enabled only while revenue
' potentials is checked, and its validated value is kept in m_BaseRevenue.
Imports System.ComponentModel

Partial Public Class frmGenAnalysisTmplOpts
  Inherits System.Windows.Forms.Form
  ''' <summary>
  ''' Untyped and late-bound, so a missing ActiveWorkbook member only fails at run time.
  ''' </summary>
  Protected applicationObject
  Public m_BaseRevenue As Double

  ''' <summary>
  ''' Any attempt to uncheck is reversed at once, so this box stays checked.
  ''' </summary>
  Private Sub chkExistingProductProfiles_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkExistingProductProfiles.CheckedChanged
    ' At least one profile has to be selected
    If chkExistingProductProfiles.Checked = False Then chkExistingProductProfiles.Checked = True
  End Sub


  Private Sub frmGenAnalysisTmplOpts_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
    If Me.Visible = True Then

      ' Check static options choices and update dialog accordingly.
      '''''''''''''''''hidden saved options''''''''''''''''''''''''''

      Dim alpha = ConjointUtility.ReadNumberFromHiddenSheet(applicationObject.ActiveWorkbook, "alpha")
      ' Values other than -999, 0 or 1 match no branch and leave the checkbox as it was.
      If alpha = -999 Then
        chkAlphaRule.Checked = False     'default
      ElseIf alpha = 0 Then
        chkAlphaRule.Checked = False
      ElseIf alpha = 1 Then
        chkAlphaRule.Checked = True
      End If

      Dim newpro = ConjointUtility.ReadNumberFromHiddenSheet(applicationObject.ActiveWorkbook, "new products")
      If newpro = -999 Then
        chkNewProductProfiles.Checked = False     'default
      ElseIf newpro = 0 Then
        chkNewProductProfiles.Checked = False
      ElseIf newpro = 1 Then
        chkNewProductProfiles.Checked = True
      End If

      Dim revenue = ConjointUtility.ReadNumberFromHiddenSheet(applicationObject.ActiveWorkbook, "revenue")
      If revenue = -999 Then
        chkRevenuePotentials.Checked = False     'default
      ElseIf revenue = 0 Then
        chkRevenuePotentials.Checked = False
      ElseIf revenue = 1 Then
        chkRevenuePotentials.Checked = True
      End If

      Dim weights = ConjointUtility.ReadNumberFromHiddenSheet(applicationObject.ActiveWorkbook, "weights")
      If weights = -999 Then
        chkRespondentsWeights.Checked = False     'default
      ElseIf weights = 0 Then
        chkRespondentsWeights.Checked = False
      ElseIf weights = 1 Then
        chkRespondentsWeights.Checked = True
      End If

      Dim firstcol = ConjointUtility.ReadNumberFromHiddenSheet(applicationObject.ActiveWorkbook, "first col")
      ' Unlike the other options, this one defaults to checked when no saved value exists.
      If firstcol = -999 Then
        chkFirstColumn.Checked = True     'default
      ElseIf firstcol = 0 Then
        chkFirstColumn.Checked = False
      ElseIf firstcol = 1 Then
        chkFirstColumn.Checked = True
      End If

    End If
    ' Runs on both show and hide, so the base revenue controls follow the revenue setting that was
    ' just restored.
    UpdateBaseRevenueEnabled()
  End Sub


  Public Sub setApplicationObject(ByVal value)
    Me.applicationObject = value
  End Sub

  Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
    HelpProvider4Me.HelpNamespace = InstallInfo.GetPath(False) & "MExl.chm"
    MyBase.OnLoad(e)
  End Sub

  Private Sub UpdateBaseRevenueEnabled()
    If chkRevenuePotentials.Checked Then
      lblBaseRevenue.Enabled = True
      txtBaseRevenue.Enabled = True
    Else
      lblBaseRevenue.Enabled = False
      txtBaseRevenue.Enabled = False
    End If
  End Sub

  Private Sub chkRevenuePotentials_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRevenuePotentials.CheckedChanged
    UpdateBaseRevenueEnabled()
  End Sub

  Private Sub txtBaseRevenue_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtBaseRevenue.Validating
    Try
      ' Text is converted to Double implicitly, so text such as "abc" throws and lands in Catch.
      m_BaseRevenue = txtBaseRevenue.Text
      If m_BaseRevenue <= 0 Then
        ' Cancelling keeps focus in the box, and m_BaseRevenue still holds the rejected value, for
        ' example -5.
        e.Cancel = True
        ErrorProvider1.SetError(txtBaseRevenue, "Must be greater than zero.")
      Else
        ErrorProvider1.SetError(txtBaseRevenue, "")
      End If
    Catch ex As Exception
      e.Cancel = True
      ErrorProvider1.SetError(txtBaseRevenue, "Must be a number")
    End Try
  End Sub
End Class
