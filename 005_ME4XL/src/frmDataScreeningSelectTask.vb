''' <summary>
''' A dialog for choosing how rows with missing data are handled: listwise deletion, average, median
''' or regression. Each radio button records its choice in _task, explains it in txtExplanation and
''' turns the threshold box on only for deletion. The caller fills MissingRowList (missing-field
''' count per row) and NumColumns before the form loads. UpdateRowsAffected then reports how many
''' rows the current percentage would delete, and the caller reads SelectedTask and
''' DeletionThreshold afterwards.
''' </summary>
Public Class frmDataScreeningSelectTask
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Keeps its default value until a radio button's CheckedChanged handler runs.
	''' </summary>
	Private _task As enTask
	Public MissingRowList As SortedList
	Public NumColumns As Integer

	Public ReadOnly Property SelectedTask() As enTask
		Get
			Return _task
		End Get
	End Property

	''' <summary>
	''' Exposes the threshold percentage as text; setting it converts with CDec, so non-numeric or
	''' out-of-range text throws.
	''' </summary>
	Public Property DeletionThreshold() As String
		Get
			Return CStr(Me.NumDelThreshold.Value)
		End Get
		Set(ByVal Value As String)
			Me.NumDelThreshold.Value = CDec(Value)
		End Set
	End Property

	Private Sub rdListwiseDel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdListwiseDel.CheckedChanged
		Try
			Me.NumDelThreshold.Enabled = True
			_task = enTask.ListwiseDeletion
			Me.txtExplanation.Text = "Deletes rows missing more than a certain percentage of fields/columns."
		Catch XCPT As Exception
			MessageBox.Show(XCPT.Message, "Listwise Deletion CheckChanged Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
		End Try
	End Sub

	Private Sub rdAvg_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdAvg.CheckedChanged
		Try
			Me.NumDelThreshold.Enabled = False
			_task = enTask.Average
			Me.txtExplanation.Text = "Replace missing data with the average value of the other values in that field/column."
		Catch XCPT As Exception
			MessageBox.Show(XCPT.Message, "Average CheckChanged Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
		End Try
	End Sub

	Private Sub rdMedian_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdMedian.CheckedChanged
		Try
			Me.NumDelThreshold.Enabled = False
			_task = enTask.Median
			Me.txtExplanation.Text = "Replace missing data with the median value of the other values in that field/column."
		Catch XCPT As Exception
			MessageBox.Show(XCPT.Message, "Median CheckChanged Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
		End Try
	End Sub

	Private Sub rdReg_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdReg.CheckedChanged
		Try
			Me.NumDelThreshold.Enabled = False
			_task = enTask.Regression
			Me.txtExplanation.Text = "Replace missing data based on a linear regression from the other present fields."
		Catch XCPT As Exception
			MessageBox.Show(XCPT.Message, "Regression CheckChanged Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
		End Try
	End Sub

	Public Sub UpdateRowsAffected()
		' If the caller never set the list, the label is left untouched.
		If IsNothing(Me.MissingRowList) Then
			Return
		End If

		' The label is hidden for the non-deletion tasks, but the count below is still refreshed.
		If Me.NumDelThreshold.Enabled = False Then
			Me.labelFixedRows.Visible = False
		Else
			Me.labelFixedRows.Visible = True
		End If

		Dim RowsChanged As Integer = 0
		' For example, 10 columns at 25% gives 2.5, rounded up to a cutoff of 3 missing fields.
		Dim cutoff As Integer = CInt(System.Math.Ceiling((Me.NumColumns * CDbl(Me.DeletionThreshold)) / 100))
		Dim Keys As IList = Me.MissingRowList.GetKeyList
		Dim Values As IList = Me.MissingRowList.GetValueList
		For row As Integer = 0 To (Me.MissingRowList.Count - 1)
			'how many fields are missing from the given row?
			If Values(Me.MissingRowList.IndexOfKey(Keys(row))) >= cutoff Then	'only fix the row if it has too many missing
				RowsChanged += 1
			End If
		Next row

		Me.labelFixedRows.Text = "deleting " & CStr(RowsChanged) & " of " & CStr(Me.MissingRowList.Count) & " incomplete rows"
	End Sub

	Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
		Dim info As New ME4XL.InstallInfo
		Me.HelpProvider4Me.HelpNamespace = info.GetPath(False) & "MExl.chm"

		Me.UpdateRowsAffected()
		MyBase.OnLoad(e)
	End Sub

	''' <summary>
	''' EnabledChanged is also handled, so switching tasks refreshes the label's visibility.
	''' </summary>
	Private Sub NumDelThreshold_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumDelThreshold.ValueChanged, NumDelThreshold.EnabledChanged
		Me.UpdateRowsAffected()
	End Sub

End Class
