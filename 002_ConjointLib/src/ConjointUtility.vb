Imports System.Runtime.InteropServices
Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>
''' The ConjointUtility class contains several static methods and constants that are used
''' by both the ConjointAnalysisController and the StudyDesignController classes.  This class
''' would typically be subclassed into the class which implements the IExcelProcessing interface
''' in order to gain access to utility methods.
''' </summary>
''' <remarks>The class contains methods for configuring workbooks in Excel (for study design definition),
''' running the Fortran algorithms, and displaying the Study Design definition wizard.</remarks>
Partial Public Class ConjointUtility

	' Used as constants for the preference order of each attribute level
	Public Const cstrIncreasing As String = "Increasing"
	Public Const cstrDecreasing As String = "Decreasing"
	Public Const cstrUnordered As String = "Unordered"

	' Used when reading the hidden sheet from Excel in order to specify that attribute data (the preference 
	' order), though brought in for each attribute, does not apply (the attribute does not have numeric level
	' values associated with each attribute level)
	Public Const hiddenwsNoValue As Integer = -999

	' Declares the name of the hidden sheet containing the pref order information in Excel
	Private Const HiddenSheetName As String = "me_conjoint_hidden"

	' Declares the entry points for the Fortran methods (these entry points are compiled DLLs)

	<DllImport("conj32.dll", EntryPoint:="design", CallingConvention:=CallingConvention.Cdecl)>
	Private Shared Sub design(ByRef ierr As Long, ByVal arrdb As String, ByVal conjpre As String, ByVal forinp As String, ByVal arrmn As String, ByVal diag As String, ByRef n1 As Integer, ByRef n2 As Integer)
	End Sub

	''' <summary>
	''' Argument order and types must match the native routine exactly, since nothing checks
	''' them at run time. ByRef values are passed by address so the routine can write ierr and
	''' the counts back.
	''' </summary>
	<DllImport("util.dll", EntryPoint:="utility", CallingConvention:=CallingConvention.Cdecl)>
	Private Shared Sub utility(ByRef ierr As Integer, ByVal conjpre As String, ByVal forinp As String, ByVal ratings As String, ByVal diag As String, ByVal weights As String, ByRef irnk As Integer)
	End Sub

	''' <summary>
	''' This utility method adds a set of Worksheets to an Excel workbook.  Each worksheet
	''' is given a default name.  In addition, this method hides a sheet by the name of "me_conjoint_hidden"
	''' after creating it.  This method is only called from within initializeToStart
	''' </summary>
	''' <param name="applicationObject">An Excel application object, used in order to create worksheets</param>
	''' <param name="name1">A string representing the desired name of the workheet containing main study design information</param>
	''' <param name="name2">A string representing the desired name of the workheet containing attribute / level information</param>
	''' <param name="hiddenName">A string representing the desired name of the workheet containing the order information (used to populate the listboxes)</param>
	''' <remarks>Called only during <see cref="StudyDesignController.initializeToStart">initializeToStart</see> method.  This method assumes that the workbook that the application
	''' object is based on is already open.</remarks>
	Public Shared Function AddWorkbook(ByVal applicationObject As Object, ByVal name1 As String, ByVal name2 As String, ByVal hiddenName As String) As Object

		Dim hiddenWSNumber As Integer
		Dim tempbook As Object = Nothing
		Dim newbookcreated As Boolean = False

		If hiddenName <> "" Then
			' xlWBATWorksheet gives a workbook with exactly one sheet, so Sheets(1) is the
			' sheet just created.
			tempbook = applicationObject.Workbooks.Add(Excel.XlWBATemplate.xlWBATWorksheet)
			tempbook.Sheets(1).Name = hiddenName
			newbookcreated = True
		End If

		If name2 <> "" Then
			If newbookcreated Then
				tempbook.Sheets.Add()
			Else
				tempbook = applicationObject.Workbooks.Add(Excel.XlWBATemplate.xlWBATWorksheet)
				newbookcreated = True
			End If
			tempbook.Sheets(1).Name = name2
		End If

		If (newbookcreated) Then
			' Sheets.Add with no arguments inserts before the active sheet, so the newest
			' sheet is always Sheets(1). With all names given, the final order is name1,
			' name2, hiddenName.
			tempbook.Sheets.Add()
		Else
			tempbook = applicationObject.Workbooks.Add(Excel.XlWBATemplate.xlWBATWorksheet)
		End If

		tempbook.Sheets(1).Name = name1


		' The hidden sheet is hidden only after the other sheets exist, because Excel refuses
		' to hide a workbook's only visible sheet. It is found by name since its index depends
		' on which names were given.
		If hiddenName <> "" Then
			For hiddenWSNumber = 1 To tempbook.Sheets.Count
				If tempbook.Sheets(hiddenWSNumber).Name = hiddenName Then
					tempbook.Sheets(hiddenWSNumber).Visible = Excel.XlSheetVisibility.xlSheetHidden
				End If
			Next
		End If

		Return tempbook
	End Function

	''' <summary>
	''' This static utility method is used to initialize and start the StudyDesignWizard and
	''' to prompt the user to find out how to handle data collection.  Note that <see cref="StudyDesignController.initializeToStart">initializeToStart</see> can be called after
	''' this step is complete in order to configure models.
	''' </summary>
	''' <param name="dsgn">The <see cref="StudyDesign">StudyDesign</see> data holder object that contains information specific to the study which is 
	''' being set up and configured by this method.</param>
	''' <param name="maxLevels">The maximum number of levels in the study design</param>
	''' <param name="useOrdering">Indicates whether preference ordering information is utilized in the study</param>
	''' <param name="goToDataColl">Indicates whether or not the user would like to go to data collection after invoking this method</param>
	''' <returns>Returns true if successful, and false if unsuccessful</returns>
	''' <remarks>This method controls a sequence of events including prompting the user to define a new study,
	''' bringing up the appropriate wizards needed to configure the study, and asking the user whether or not
	''' they want to go to data collection (if the study was successfully defined).</remarks>
	Public Shared Function RunWizard(ByVal dsgn As StudyDesign, ByRef maxLevels As Integer, ByRef useOrdering As Boolean, ByRef goToDataColl As Boolean) As Boolean

		Dim theWizard As New frmGenStudyDesignTmplWizStart
		Dim theExpert As New frmGenStudyDesignTmplWizExpert
		Dim theGoToDataColl As New frmAskGenDataColl
		' States: 1 is the start dialog, 2 the expert form, 3 the step-by-step pages, and 4
		' the data collection prompt. In every dialog, Yes moves forward, No goes back and
		' Cancel returns False.
		Dim currState As Integer = 1
		Dim finished As Boolean = False
		Dim canceled As Boolean
		Dim numAttribs As Integer
		Dim i As Integer

		goToDataColl = False

		canceled = False
		numAttribs = 3
		' A caller that cancels before state 4 or the expert path still gets maxLevels 2.
		maxLevels = 2
		Do While Not finished
			If (currState = 1) Then
				' Start the wizard here
				Dim result As DialogResult = theWizard.ShowDialog
				If (result = DialogResult.Cancel) Then
					finished = True
					Return False
				Else
					' Any other result, or Yes with neither option checked, leaves currState
					' at 1, so the start dialog shows again.
					If (result = DialogResult.Yes) Then
						If theWizard.rbExpert.Checked Then
							currState = 2
						ElseIf theWizard.rbUseWizard.Checked Then
							currState = 3
						End If
					End If
				End If
			ElseIf (currState = 2) Then
				Dim result As DialogResult = theExpert.ShowDialog
				If (result = DialogResult.Cancel) Then
					finished = True
					Return False
				ElseIf (result = DialogResult.No) Then
					currState = 1
				ElseIf (result = DialogResult.Yes) Then
					finished = True
					canceled = True
					' The expert path returns here without the data collection prompt, so
					' goToDataColl stays False and useOrdering is left as passed in.
					numAttribs = theExpert.numerNumAttribs.Value
					maxLevels = theExpert.numerMaxLevels.Value

					If GenerateDefaultStudyDesignTemplate(dsgn, numAttribs, maxLevels) Then
						Return True
					Else
						Return False
					End If
				End If
			ElseIf (currState = 3) Then
				' A new controller is made each time state 3 is entered, so going back from
				' state 4 restarts at page 0 over the same dsgn.
				Dim aControl As New StudyDesignController(dsgn)

				Dim wizardFinished As Boolean = False
				Dim wizardPage As Integer = 0
				Do While Not wizardFinished
					aControl.setPage(wizardPage)
					Dim aWizard As New genStudyDesignTmplWizMain
					aWizard.setController(aControl)
					Dim result As DialogResult = aWizard.ShowDialog
					If (result = DialogResult.Cancel) Then
						finished = True
						wizardFinished = True
						Return False
					ElseIf (result = DialogResult.No) Then
						Dim nextPage As Integer
						nextPage = aControl.getPrevAction()
						' -1 from getPrevAction means there is no earlier page, so control
						' goes back to the start dialog.
						If nextPage = -1 Then
							wizardFinished = True
							currState = 1
						Else
							wizardPage = nextPage
						End If
					ElseIf (result = DialogResult.Yes) Then
						Dim nextPage As Integer
						nextPage = aControl.getNextAction()
						' -1 from getNextAction means the last page is done.
						If nextPage = -1 Then
							wizardFinished = True
							currState = 4
						Else
							wizardPage = nextPage
						End If
					End If

				Loop
			ElseIf (currState = 4) Then
				canceled = False
				' maxLevels is calculated here 
				maxLevels = 0
				useOrdering = False
				For i = 0 To dsgn.getNumAttributes - 1
					If (dsgn.getNumLevels(i) > maxLevels) Then
						maxLevels = dsgn.getNumLevels(i)
					End If
				Next i

				Dim res As DialogResult = theGoToDataColl.ShowDialog
				If res = DialogResult.Cancel Then
					finished = True
					Return False
				ElseIf res = DialogResult.No Then
					' No goes back to the step-by-step pages, not to the start dialog.
					currState = 3
				ElseIf res = DialogResult.Yes Then
					finished = True
					If theGoToDataColl.rbGotoDataColl.Checked Then
						goToDataColl = True
					Else
						goToDataColl = False
					End If
					Return True
				End If
			End If
		Loop

		Return False
	End Function

End Class
