Partial Public Class frmClustAnalysis

    Private isTemplate As Boolean
    Private applicationObject As Object
    Private clustObject As Cluster
    Private workbook As Object

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Sub setForExecution()
        isTemplate = False
    End Sub

    ''' <summary>
    ''' Stores the host application, workbook and cluster object for later use. It must be called
    ''' before the form is shown, because OnLoad calls into clustObject and would hit a null
    ''' reference without it.
    ''' </summary>
    Public Sub InitAppObj(ByRef appObj As Object, ByRef wbObj As Object, ByRef clustObj As Cluster)
        applicationObject = appObj
        clustObject = clustObj
        workbook = wbObj
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        ' Points the help provider at the help file in the folder returned by InstallInfo.GetPath.
        Me.HelpProvider4Me.HelpNamespace = InstallInfo.GetPath(False) & "MExl.chm"
        ' Only writes the scaling mode to the trace output, and neither branch changes the layout.
        If (Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font) Then
            System.Diagnostics.Trace.WriteLine(String.Format("fCA-oL00000 Is Font: [{0}][{1}]", Me.AutoScaleMode, System.Enum.GetName(GetType(System.Windows.Forms.AutoScaleMode), Me.AutoScaleMode)))
        Else
            System.Diagnostics.Trace.WriteLine(String.Format("fCA-oL00000 Is not Font: [{0}][{1}]", Me.AutoScaleMode, System.Enum.GetName(GetType(System.Windows.Forms.AutoScaleMode), Me.AutoScaleMode)))
        End If

        ' Pre-sets the ID checkbox from the cluster object's default for this workbook. If this
        ' changes Checked, CheckedChanged fires and updates the lblNext text.
        If clustObject.GetDefaultRowLabelColumnPresent(workbook) Then
            checkIDPresent.Checked = True
        Else
            checkIDPresent.Checked = False
        End If

        ' The base OnLoad runs after the checkbox default is applied, so any Load handlers see it
        ' already set.
        MyBase.OnLoad(e)
    End Sub

    Private Sub numClusters_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles numClusters.Validating
        ' Cancelling keeps focus on the control until the value is in range. For example, 1 is
        ' rejected and 2 is accepted.
        If (numClusters.Value < 2) Or (numClusters.Value > 15) Then
            e.Cancel = True
            Me.ErrorProviderNumClust.SetError(numClusters, "Number of clusters must be between 2 and 9")
        End If
    End Sub

    Private Sub numClusters_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles numClusters.Validated
        ' Runs only after validation succeeds, clearing any error set earlier.
        Me.ErrorProviderNumClust.SetError(numClusters, "")
    End Sub

    Private Sub numSignificance_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles numSignificance.Validating
        ' The range is inclusive, so both 0 and 100 pass.
        If (numSignificance.Value < 0) Or (numSignificance.Value > 100) Then
            e.Cancel = True
            Me.ErrorProviderNumClust.SetError(numSignificance, "Significance must be between 0 and 100")
        End If

    End Sub

    Private Sub numSignificance_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles numSignificance.Validated
        Me.ErrorProviderNumClust.SetError(numSignificance, "")
    End Sub

    Private Sub checkIDPresent_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles checkIDPresent.CheckedChanged
        ' Tells the user whether the first column of the segmentation range should hold respondent
        ' ids.
        If checkIDPresent.Checked Then
            lblNext.Text = "Next, you will be asked to select Cell Ranges for Segmentation Data (with the first column containing respondents' ids) and Discriminant Data."
        Else
            lblNext.Text = "Next, you will be asked to select Cell Ranges for Segmentation Data and Discriminant Data."
        End If
    End Sub
End Class
