' Dialog for choosing how a conjoint analysis is run: which product set to simulate, the choice
' rule, optional outputs and, for optimal products, what to optimize. Option Strict Off lets
' applicationObject be used late-bound. Each time the form becomes visible it restores every
' setting from a number kept on a hidden worksheet of the active workbook, so setApplicationObject
' must be called first. After that, CheckedChanged handlers keep dependent controls in step
' through UpdateBaseRevenueEnabled and rebuild the next-steps label through genLabel.
Option Strict Off
Option Explicit On 
Imports MSExcel = Microsoft.Office.Interop.Excel

Public Class frmAnalysisOpts
  Inherits System.Windows.Forms.Form
  ''' <summary>
  ''' Late-bound object whose ActiveWorkbook supplies the hidden sheets read in VisibleChanged; it
  ''' stays Nothing until setApplicationObject is called.
  ''' </summary>
  Protected applicationObject As Object
  Public Sub New()
    MyBase.New()
    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call

  End Sub

  ''' <summary>
  ''' Only showing the form restores settings from the workbook; hiding it only refreshes the label
  ''' at the end.
  ''' </summary>
  Private Sub frmAnalysisOpts_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
    If Me.Visible Then  'initialize controls based on the hidden worksheets
      Dim iIncremental As Integer
      Dim iNumLevels As Integer
      Dim iFirstCol As Integer
      Dim iLastCol As Integer
      Dim iANSWER As Integer
      Dim iChoiceRule As Integer
      Dim iMarketShares As Integer
      ' A result of -999 gets the same default as 0, so existing products only is selected.
      iANSWER = ConjointUtility.ReadNumberFromHiddenSheet(applicationObject.ActiveWorkbook, "analysis simulation")
      If iANSWER = -999 Then
        rbExistProdOnly.Checked = True
      ElseIf iANSWER = 0 Then
        rbExistProdOnly.Checked = True
      ElseIf iANSWER = 1 Then
        rbWithNewProds.Checked = True
      ElseIf iANSWER = 2 Then
        rbOptimalProds.Checked = True
        ' Checking rbOptimalProds just above fires its handler, which selects market-share
        ' optimization, so the stored target must be read after it to override that choice.
        iANSWER = ConjointUtility.ReadNumberFromHiddenSheet(applicationObject.ActiveWorkbook, "optimizebyrevenue")
        If iANSWER = 1 Then
          rbOptimizeRevenue.Checked = True
        Else
          rbOptimizeMarketShares.Checked = True
        End If
      End If
      iChoiceRule = ConjointUtility.ReadNumberFromHiddenSheet(applicationObject.ActiveWorkbook, "analysis choice rule")
      If iChoiceRule = -999 Then
        rbFirstChoice.Checked = True
      ElseIf iChoiceRule = 0 Then
        rbFirstChoice.Checked = True
      ElseIf iChoiceRule = 1 Then
        rbShareOfPref.Checked = True
      ElseIf iChoiceRule = 2 Then
        rbAlphaRule.Checked = True
      ElseIf iChoiceRule = 3 Then
        rbLogit.Checked = True
      End If
      iNumLevels = ConjointUtility.ReadNumberFromHiddenSheet(applicationObject.ActiveWorkbook, "analysis num optimal")
      If iNumLevels = -999 Then
        ' With no stored count, five optimal products is the default.
        iNumLevels = 5
      End If
      numerNumOptProds.Value = iNumLevels
      iIncremental = ConjointUtility.ReadNumberFromHiddenSheet(applicationObject.ActiveWorkbook, "analysis incr rev")
      If iIncremental = -999 Then
        'try the legacy worksheet name
        iIncremental = ConjointUtility.ReadNumberFromHiddenSheet(applicationObject.ActiveWorkbook, "revenue")
      End If
      If iIncremental = -999 Then
        chkIncrRev.Checked = False
      ElseIf iIncremental = 0 Then
        chkIncrRev.Checked = False
      ElseIf iIncremental = 1 Then
        chkIncrRev.Checked = True
      End If
      iFirstCol = ConjointUtility.ReadNumberFromHiddenSheet(applicationObject.ActiveWorkbook, "analysis first col")
      If iFirstCol = -999 Then
        ' Unlike the other checkboxes, first-column defaults to checked when the read returns
        ' -999.
        chkFirsCol.Checked = True
      ElseIf iFirstCol = 0 Then
        chkFirsCol.Checked = False
      ElseIf iFirstCol = 1 Then
        chkFirsCol.Checked = True
      End If
      iLastCol = ConjointUtility.ReadNumberFromHiddenSheet(applicationObject.ActiveWorkbook, "analysis last col")
      If iLastCol = -999 Then
        'try the legacy worksheet name
        iLastCol = ConjointUtility.ReadNumberFromHiddenSheet(applicationObject.ActiveWorkbook, "weights")
      End If
      If iLastCol = -999 Then
        chkLastCol.Checked = False
      ElseIf iLastCol = 0 Then
        chkLastCol.Checked = False
      ElseIf iLastCol = 1 Then
        chkLastCol.Checked = True
      End If
      iMarketShares = ConjointUtility.ReadNumberFromHiddenSheet(applicationObject.ActiveWorkbook, "analysis market shares")
      If iMarketShares = -999 Then
        ' With no stored choice, market shares follow the alpha rule, which needs them.
        chkMarketShares.Checked = rbAlphaRule.Checked
      ElseIf iMarketShares = 0 Then
        chkMarketShares.Checked = rbAlphaRule.Checked
      ElseIf iMarketShares = 1 Then
        chkMarketShares.Checked = True
      End If
    End If
    ' Runs for both showing and hiding, after every restored setting has fired its own handlers.
    lblNextSteps.Text = genLabel()
  End Sub
  Public Sub setApplicationObject(ByVal value As Object)
    applicationObject = value
  End Sub
  ''' <summary>
  ''' No label refresh is needed here, because leaving or entering this option also changes
  ''' rbWithNewProds, whose handler rebuilds the label.
  ''' </summary>
  Private Sub rbExistProdOnly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbExistProdOnly.CheckedChanged
    UpdateBaseRevenueEnabled()
  End Sub

  Private Sub rbWithNewProds_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbWithNewProds.CheckedChanged
    lblNextSteps.Text = genLabel()
    UpdateBaseRevenueEnabled()
  End Sub

  Private Sub rbOptimalProds_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbOptimalProds.CheckedChanged
    UpdateBaseRevenueEnabled()
    ' Entering optimal mode always starts with market-share optimization selected; the revenue
    ' target can then be picked only if incremental revenue is on.
    If rbOptimalProds.Checked Then
      rbOptimizeMarketShares.Checked = True
    End If
  End Sub

  ''' <summary>
  ''' Forcing the checkbox on fires chkMarketShares_CheckedChanged, so the label gains "Market
  ''' Shares"; the checkbox is locked until another rule is chosen.
  ''' </summary>
  Private Sub rbAlphaRule_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbAlphaRule.CheckedChanged
    If rbAlphaRule.Checked Then
      chkMarketShares.Checked = True
      chkMarketShares.Enabled = False
    Else
      chkMarketShares.Enabled = True
    End If
  End Sub

  ''' <summary>
  ''' Lists the ranges still to be selected, always starting with existing profiles. With new
  ''' products and market shares checked, indx is 2 and the text ends ", Existing Product Profiles,
  ''' New Product Profiles, and Market Shares".
  ''' </summary>
  Private Function genLabel() As String
    Dim commodities(5) As String
    Dim i, indx As Integer
    Dim sTmp As String
    For i = 0 To UBound(commodities)
      commodities(i) = ""
    Next
    indx = 0
    commodities(0) = "Existing Product Profiles"
    If rbWithNewProds.Checked Then
      indx = indx + 1
      commodities(indx) = "New Product Profiles"
    End If
    If chkMarketShares.Checked Then
      indx = indx + 1
      commodities(indx) = "Market Shares"
    End If
    If chkIncrRev.Checked Then
      indx = indx + 1
      commodities(indx) = "Incremental Revenue Potentials"
    End If
    sTmp = "Next, you will be asked to select ranges for the Conjoint Study Design, Preference Partworths"
    ' Every item gets a leading comma and only the last gets "and", so with indx 0 the text ends
    ' ", and Existing Product Profiles".
    For i = 0 To indx
      sTmp = sTmp + ", "
      If i = indx Then
        sTmp = sTmp + "and "
      End If
      sTmp = sTmp + commodities(i)
    Next
    Return sTmp
  End Function

  ''' <summary>
  ''' Enables the optimization controls only in optimal-products mode, and the revenue target and
  ''' base revenue only when incremental revenue is checked.
  ''' </summary>
  Private Sub UpdateBaseRevenueEnabled()
    If rbOptimalProds.Checked Then
      numerNumOptProds.Enabled = True
      chkInclusion.Enabled = True
      rbOptimizeMarketShares.Enabled = True
      If chkIncrRev.Checked Then
        rbOptimizeRevenue.Enabled = True
      Else
        rbOptimizeRevenue.Enabled = False
      End If
    Else
      numerNumOptProds.Enabled = False
      chkInclusion.Enabled = False
      rbOptimizeMarketShares.Enabled = False
      rbOptimizeRevenue.Enabled = False
      ' Leaving optimal mode clears both optimization targets and the inclusion option, so no
      ' hidden choice survives.
      rbOptimizeMarketShares.Checked = False
      rbOptimizeRevenue.Checked = False
      chkInclusion.Checked = False
    End If

    If chkIncrRev.Checked Then
      lblBaseRevenue.Enabled = True
      txtBaseRevenue.Enabled = True
    Else
      lblBaseRevenue.Enabled = False
      txtBaseRevenue.Enabled = False
      ' Turning incremental revenue off while optimizing revenue switches the target to market
      ' shares, because revenue optimization is disabled.
      If rbOptimizeRevenue.Checked Then
        rbOptimizeRevenue.Checked = False
        rbOptimizeMarketShares.Checked = True
      End If
    End If

  End Sub

  Private Sub chkMarketShares_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMarketShares.CheckedChanged
    lblNextSteps.Text = genLabel()
  End Sub

  Private Sub chkIncrRev_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkIncrRev.CheckedChanged
    lblNextSteps.Text = genLabel()
    UpdateBaseRevenueEnabled()
  End Sub

  ''' <summary>
  ''' Base revenue shown in txtBaseRevenue on load and written back by its Validating handler.
  ''' </summary>
  Public m_BaseRevenue As Double

  ''' <summary>
  ''' Sets the help file and initial enabled states before the base class raises Load.
  ''' </summary>
  Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
    HelpProvider4Me.HelpNamespace = InstallInfo.GetPath(False) + "MExl.chm"
    UpdateBaseRevenueEnabled()
    ' put the current revenue setting
    txtBaseRevenue.Text = m_BaseRevenue.ToString
    MyBase.OnLoad(e)
  End Sub

  ''' <summary>
  ''' Cancelling the event holds focus in the box until it holds a positive number.
  ''' </summary>
  Private Sub txtBaseRevenue_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtBaseRevenue.Validating
    Try
      ' The field takes the parsed value even when the check below rejects it; only text CDbl
      ' cannot convert leaves it unchanged.
      m_BaseRevenue = CDbl(txtBaseRevenue.Text)
      If m_BaseRevenue <= 0 Then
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
  Private Sub rbOptimizeRevenue_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbOptimizeRevenue.CheckedChanged
    If rbOptimizeRevenue.Checked Then
      ' The revenue target moves the track bar to -100, while the market-share target moves it to
      ' the maximum.
      tbOptimize.Value = -100
    End If
  End Sub
  Private Sub rbOptimizeMarketShares_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbOptimizeMarketShares.CheckedChanged
    If rbOptimizeMarketShares.Checked Then
      ' Maximum (100) rather than the number: the designer checks this button before it sets the
      ' track bar's range, and Mono's TrackBar rejects 100 there.
      tbOptimize.Value = tbOptimize.Maximum
    End If
  End Sub
End Class
