Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop

Public Class LatentClass


    ''' <summary>
    ''' These map to the hd2 keywords: Ignore to "dummy nil", Discrete to "discrete nominal",
    ''' Location to "real location" and Real to "real scalar".
    ''' </summary>
    Public Enum DataType
        Discrete
        Real
        Ignore
        Location
    End Enum


    ''' <summary>
    ''' Each value is the index of its keyword in modelStrings, so a new member needs a matching
    ''' slot there. Indices 2 and 3 have no keyword, and numModelTypes equals the array length.
    ''' </summary>
    Public Enum ModelType
        Ignore = 1
        Single_multinomial = 5
        Single_normal_cn = 7
        Single_normal_cm = 6
        Multi_normal_cn = 4
        DefaultModel = 0
    End Enum

    Private Const lcdllname As String = "LCwrapper.dll"
    Private Const mnlDllName As String = "mnlwrapper.dll"
    'the DLL only recognizes certain parameters, so define them here now
    'as an array of strings that we can access by index

    'now define strings that can be accessed using the ModelType as the 
    'index into the array.  The use of the enum allows self-documenting
    'code when selecting which model to use.
    Public Shared modelStrings() As String = {"default", "ignore", "", "", "multi_normal_cn", "single_multinomial", "single_normal_cm", "single_normal_cn"}


    Private Function GetCLSID() As String
        Dim idx As Integer

        Try
            Dim objAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
            DLLpath = objAssembly.CodeBase

            Dim objectAssemblyName As System.Reflection.AssemblyName
            Dim Resources() As String = objAssembly.GetManifestResourceNames
            objectAssemblyName = objAssembly.GetName(True)
        Catch ex As Exception

        End Try

        If DLLpath.StartsWith("file:///") Then
            DLLpath = DLLpath.Substring(8)

        End If
        idx = DLLpath.LastIndexOf("/") + 1
        DLLpath = DLLpath.Substring(0, idx)
        Return DLLpath
    End Function


    ''' <summary>
    ''' Translates a return code of the AutoClass DLL into a message.
    ''' </summary>
    ''' <param name="retCode">Error code thrown by AutoClass</param>
    ''' <returns>A string describing the error</returns>
    ''' <remarks></remarks>
    Public Function AutoClassException(ByVal retCode As Integer) As String
        ' this 1 based enumeration corresponds to 1 based error/exception lists in 
        ' the Lisp code.

        ' We added 1 to range so that error condition 0 would fail,
        ' and as a side effect the Lisp code was 1 based.  
        ' Thus we just subtract 1.

        ' If Lisp adds a new error condition, you need to update this code
        ' to handle the new zero based condition.
        Dim r As Integer = retCode - 1
        ' r is retCode - 1, so retCode 2 reports "Exception 1", and the negative cases come from
        ' retCode -12 to -10.
        Dim s As String = "Exception " & r & ": "
        Select Case r
            Case -13
                Return s & "Cannot find function in DLL"
            Case -12
                Return s & "Unable to load DLL"
            Case -11
                Return s & "Unable to find DLL location"
            Case 1
                Return s & "An error has occurred that has prevented execution of the latent class model.  Please check your data for errors (e.g. insufficient data, missing columns, columns with 0 variance, incorrect data type) and try again."
            Case 2
                Return s & "Invalid data file format definition name"
            Case 3
                Return s & "Number of attributes should be a positive number"
            Case Else
                Return s & "Unhandled exception"
        End Select
    End Function


    <DllImport(lcdllname, EntryPoint:="autoclass_nasa_wrapper", CallingConvention:=CallingConvention.Cdecl)> _
    Private Shared Function autoclass_nasa_wrapper(ByVal OpType As Integer, _
         ByVal fn1 As String, ByVal fn2 As String, ByVal fn3 As String, _
         ByVal fn4 As String, _
         ByVal ClassID As String, ByRef retParam As Integer, _
         ByRef retParam2 As Double) As Integer
    End Function

    <DllImport(mnlDllName, EntryPoint:="latent_discrm", CallingConvention:=CallingConvention.Cdecl)> _
    Private Shared Function LATENT_DISCRM(ByRef ret As Long, ByRef errLevel As Long, _
                ByVal discfile As String, ByVal diafn As String, _
                ByVal fOut As String, _
                ByRef nrows As Long, ByRef ncols As Long, _
                ByRef nclust As Long, _
                ByRef significance As Long, ByVal ClassID As String, ByVal logFile As String, ByRef gp As Integer, ByRef prop As Double) As Long
    End Function

    Public wbData As Object
    Public bUseAIC As Boolean
    Public ClassId As String

    Public probabilities As Double(,)

    Public bDiscrim As Boolean = False
    Private bSaveSettings As Boolean

    Public __bDiscrmFuncsAvail As Boolean
    ' these variables hold the classification data for each solution.
    ' results of call to create_classify_sheets() go here.
    Public nSave As Integer = 0
    Public maxClass As Integer = 0
    Public startJ As Integer = 0
    Public discrmSig As Integer
    Public searchIResults() As Integer
    Public searchDResults() As Double
    Public ReportSelection() As Boolean
    Public NumClasses() As Integer

    Public xlApp As Excel.Application
    ' Flag for each variable denoting if it has missing values
    Public flagMissing() As Boolean
    ' Dictionary of values for dumb variables.
    Public dictionary(_attrCount) As IList
    Public wbOut As Object
    Private __classifytotal As Double(,)
    Private __classifycproj As Double(,)
    Private __classifyng As Integer
    Private __classifynum As Integer
    Private __classifym As Integer

    ' these variables hold the summary statistics for each solution.
    ' results of call to get_cycle_summary() and
    ' get_case_membership() go here..
    Private _theDiscDatFile As String 'We read these discriminant data into the Autoclass API from one file.

    ' we create it here since we get the data from the user and then massage it to what Autoclass needs.
    Dim _IDPresent As Boolean = True
    ''' <summary>
    ''' The last element holds the row count, one past the clusters.
    ''' </summary>
    Private __clusterSizes() As Integer
    ''' <summary>
    ''' Row numSegs holds the overall figures, one past the clusters.
    ''' </summary>
    Private __clusterAvgs As Double(,), __clusterAvgsDisc As Double(,)
    Private __varianceDisc() As Double, __variance() As Double
    Private __varExplDisc() As Double ' variance explained by disc function
    Private __cumSig() As Double ' cumulative sig by disc function
    ''' <summary>
    ''' Column 0 holds the case count of each actual cluster, and columns 1 to n hold the predicted
    ''' counts.
    ''' </summary>
    Private __confusion As Double(,) ' Confusion matrix for disc funcs
    Private __discFuncs As Double(,) '  coefficients for disc funcs
    Private __discFuncSig As Integer ' number of sig disc funcs
    Private __discfuncMax As Integer ' number of disc funcs
    Private __clusterMembership As Integer()
    ''' <summary>
    ''' Running offsets of class slots in probabilities, with _skipList(0) = 0. Solution cls has
    ''' _skipList(cls + 1) - _skipList(cls) classes. Every per-solution method below reads its class
    ''' count this way, so WriteRParams must have filled it first.
    ''' </summary>
    Private _skipList() As Integer

    Private _maxClasses As Integer
    Private _numReports As Integer 'Number of different reports to request.

    ' Varying numbers of classes per search
    Public _ReportIDs() As Integer

    Private _defaultModel As ModelType
    Public _attrCount As Long
    Public _rowCount As Long
    Public _attrCountDisc As Long
    Public attrNames As String()

    Private _discDS As DataScreening

    Private tfn As String
    Public numParams As Integer
    Public mType() As ModelType
    Public dType() As DataType
    Public dRange() As Double
    Public dError() As Double
    Public dZero() As Double

    Dim seed As Double

    Private _dataRng As Excel.Range

    ''' <summary>
    ''' Both are 1, skipping the header row and the ID column of the range.
    ''' </summary>
    Private _dColIdx As Integer, _dRowIdx As Integer
    Public Const numModelTypes = 8

    Private DLLpath As String

    Private tmpFiles As System.CodeDom.Compiler.TempFileCollection

    ''' <summary>
    ''' This routine hides the details of running clustering method.
    ''' </summary>
    ''' <returns>
    ''' True if the search ran successfully.
    ''' </returns>
    ''' <remarks>
    ''' Autoclass requires an input data base.
    ''' This routine uses the segmentation data frame to populate it.
    ''' Autoclass can also create a data base from a Defined Name.
    ''' 
    ''' Maybe we can use a similar approach in future.
    ''' </remarks>
    ''' 
    Function run_search() As Boolean
        Dim ret As Integer, i As Integer
        ' Set up names for the files we need for input and output
        Dim fnEnd As Integer
        ' The return value is not used. DLLpath is set as a side effect and is passed to every DLL
        ' call.
        GetCLSID()

        Dim seg As New Cluster
        ' Only the stem of the temp name is kept. The .db2, .hd2, .model, .s-params and other
        ' files are created beside it under the same stem.
        tfn = System.IO.Path.GetTempFileName

        ' Files added with keepFile False are removed together through tmpFiles.
        tmpFiles.AddFile(tfn, False)


        ' remove trailing extension, typically .tmp
        fnEnd = tfn.LastIndexOf(".")
        tfn = tfn.Substring(0, fnEnd)

        ' The order matters. SetAttributes sizes the per-attribute arrays, GetAttributes reads the
        ' header names, and WriteDB2File then overwrites dType and mType from the cell contents.
        ' WriteModel and WriteHD2File read those types later, so they must run after it.
        If GetRange() Then
            SetAttributes()
            GetAttributes()
            If Not Me.WriteDB2File(tfn + ".db2") Then
                MessageBox.Show("The data could not be written for the latent class model. Please check your data and try again.", "Exception", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If

            Dim fm As New frmLatentClass

            fm.brains = Me
            ' this seed and parameters need a different persistence or type
            fm.chkDiscrim.Checked = seg.GetDefaultUseDiscrimination(wbData)
            fm.numStartJ.Value = seg.GetDefaultStartClust(wbData)
            fm.numSeg.Value = seg.GetDefaultMaxClust(wbData)
            fm.chkNumSeg.Checked = seg.GetDefaultUseMaxClust(wbData)
            fm.chkStartJ.Checked = seg.GetDefaultUseStartClust(wbData)
            If seg.GetDefaultModelCriterion(wbData) = ModelCriterion.UseLogLikelihood Then
                fm.rbLogLikelihood.Checked = True
                fm.rbAIC.Checked = False
            Else
                fm.rbLogLikelihood.Checked = False
                fm.rbAIC.Checked = True
            End If

            If fm.ShowDialog = Windows.Forms.DialogResult.OK Then
                If fm.chk_SaveChoice.Checked Then
                    bSaveSettings = True
                    seg.SetDefaultSegmentationRange(wbData, _dataRng)
                Else
                    bSaveSettings = False
                End If
                seed = fm.numSeed.Value
                bDiscrim = fm.chkDiscrim.Checked

                If (bSaveSettings) Then
                    seg.SetDefaultUseDiscrimination(wbData, bDiscrim)
                    seg.SetDefaultStartClust(wbData, fm.numStartJ.Value)
                    seg.SetDefaultMaxClust(wbData, fm.numSeg.Value)
                    seg.SetDefaultUseStartClust(wbData, fm.chkStartJ.Checked)
                    seg.SetDefaultUseMaxClust(wbData, fm.chkNumSeg.Checked)
                    If (fm.rbLogLikelihood.Checked) Then
                        seg.SetDefaultModelCriterion(wbData, ModelCriterion.UseLogLikelihood)
                    Else
                        seg.SetDefaultModelCriterion(wbData, ModelCriterion.UseAICCriterion)
                    End If

                End If

                If bDiscrim Then
                    Me.GrabDiscriminantData()
                End If

                nSave = fm.numSolutions.Value
                If fm.chkNumSeg.Checked Then
                    maxClass = fm.numSeg.Value
                Else
                    maxClass = 0
                End If
                If fm.chkStartJ.Checked Then
                    startJ = fm.numStartJ.Value
                Else
                    startJ = 0
                End If
                If fm.chkDiscrim.Checked Then
                    discrmSig = fm.numSig.Value
                End If

                ' These outputs of a previous run under the same stem are removed before the
                ' search.
                If System.IO.File.Exists(tfn & ".log") Then
                    System.IO.File.Delete(tfn & ".log")
                End If
                Me.WriteSParams(tfn & ".s-params")
                Me.WriteModel(tfn & ".model")
                Me.WriteHD2File(tfn & ".hd2")
                tmpFiles.AddFile(tfn & ".s-params", False)
                tmpFiles.AddFile(tfn & ".model", False)
                tmpFiles.AddFile(tfn & ".hd2", False)
                If System.IO.File.Exists(tfn & ".results-bin") Then
                    System.IO.File.Delete(tfn & ".results-bin")
                End If

                If System.IO.File.Exists(tfn & ".search") Then
                    System.IO.File.Delete(tfn & ".search")
                End If

                ' These arrays are an in/out buffer for the DLL, with three integers per solution
                ' (classes, terms, iterations) plus one double per solution. The zeroing loop has
                ' to come before the assignments below, because slots 0 and 1 and
                ' searchDResults(0) are then reused to pass the seed, the criterion and maxClass
                ' in.
                ReDim searchIResults(nSave * 3 + 3)
                ReDim searchDResults(nSave)
                For i = 0 To nSave
                    searchIResults(i * 3) = 0 ' num classes
                    searchIResults(i * 3 + 1) = 0 ' num terms
                    searchIResults(i * 3 + 2) = 0 ' num iterations
                    searchDResults(i) = 0.0 ' final log relative marginal  
                Next

                ReDim ReportSelection(nSave)
                ReDim NumClasses(nSave)

                ReDim _skipList(nSave)

                searchDResults(0) = maxClass
                ' seed is a Double and is rounded when stored as Integer.
                searchIResults(0) = seed
                searchIResults(1) = fm.numCritSelect.Value

                ' Any nonzero criterion value selects AIC.
                If fm.numCritSelect.Value = 0 Then
                    bUseAIC = False
                Else
                    bUseAIC = True
                End If

                Trace.WriteLine("            Running search function")
                Trace.Flush()
                ' Operation 11 is the step the surrounding trace lines call the search. The first
                ' array elements are passed ByRef so the DLL reads and writes the whole buffers.
                ' Only a return of 1 counts as success, and every other code is turned into a
                ' message.
                ret = autoclass_nasa_wrapper(11, tfn & ".db2", tfn & ".hd2", tfn & ".model", tfn & ".s-params", DLLpath, searchIResults(0), searchDResults(0))
                Trace.WriteLine("            Returned from search function")
                Trace.Flush()
                If ret = 1 Then
                    Return True
                Else ' some error, display message and return nothing
                    Dim str As String = AutoClassException(ret)
                    MessageBox.Show(str, "Exception", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If
            Else ' user canceled dialog
                Return False
            End If
        Else ' user canceled input
            Return False
        End If
    End Function
    Sub GrabDiscriminantData()
        Dim seg As New Cluster


        _theDiscDatFile = System.IO.Path.GetTempFileName ' put it in same directory as search file
        Dim discRange As String = seg.GetDefaultDiscriminationRange(wbData)
        Dim ms As MissingValues

        Dim tssn As Integer = 1402
        Dim helpfn As Object = InstallInfo.GetPath(False) & "MExl.chm"
        Dim InRange As Object
        If _IDPresent Then
            ' Type 8 makes InputBox return a Range. Cancel returns False, which the IsReference
            ' test below rejects.
            InRange = xlApp.InputBox( _
                "Please select Discriminant Data." & ControlChars.Cr & ControlChars.Cr & "The first column should contain respondent names or IDs." & ControlChars.Cr & ControlChars.Cr & "The first row should contain discriminant variable names.", Default:=discRange, HelpFile:=helpfn, HelpContextID:=tssn, Type:=8)
        Else
            InRange = xlApp.InputBox( _
                "Please select Discriminant Data." & ControlChars.Cr & ControlChars.Cr & "The first column should contain numerical data." & ControlChars.Cr & ControlChars.Cr & "The first row should contain discriminant variable names.", Default:=discRange, HelpFile:=helpfn, HelpContextID:=tssn, Type:=8)
        End If

        ' Clearing bDiscrim is how a cancelled selection is signalled to the caller, which goes on
        ' without discrimination.
        If Not IsReference(InRange) Then
            bDiscrim = False
            Exit Sub
        Else
            If bSaveSettings Then
                seg.SetDefaultDiscriminationRange(xlApp.ActiveWorkbook, InRange)
            End If
        End If


        ms = New MissingValuesOverride

        _discDS = New DataScreeningOverride

        ' If imputation fails, nothing is written and _attrCountDisc keeps its earlier value.
        If (Not ms.ImputeMissingValues(wbData, InRange, MissingValues.enLabelsAvailability.RowAndColumnLabels, MissingValues.enModel.Mean, Nothing)) Then Exit Sub
        _discDS.SetInputData(ms.OutData, ms.RowTitles, ms.ColumnTitles)
        _discDS.correlationTolerance = 0.2
        _discDS.varianceTolerance = 0.001
        _discDS.ScreenData()

        Dim ofile As System.IO.StreamWriter
        Dim _i As Integer
        Dim _j As Integer
        Dim _dblTemp As Double
        Trace.WriteLine("    Writing Discrimination data " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        ' GetTempFileName has already created the file empty, so appending writes from the start.
        ' The layout is a title line, "rows cols", the value rows, one "dvarN" name per column,
        ' then one row label per data row.
        ofile = System.IO.File.AppendText(_theDiscDatFile)
        ofile.WriteLine("Discrimination Data")
        ofile.Write(_discDS.OutData.GetUpperBound(0) + 1)
        ofile.Write(" ")
        ofile.Write(_discDS.OutData.GetUpperBound(1) + 1)
        ofile.WriteLine()
        ' This counts columns after screening, so later tables see only the columns that
        ' ScreenData kept.
        _attrCountDisc = _discDS.OutData.GetUpperBound(1) + 1

        For _i = 0 To _discDS.OutData.GetUpperBound(0)
            For _j = 0 To _discDS.OutData.GetUpperBound(1)
                ofile.Write(" ")
                _dblTemp = _discDS.OutData(_i, _j)
                ' The format "00.0000" pads to two integer digits and four decimals, so 3.5 is
                ' written as "03.5000".
                ofile.Write(_dblTemp.ToString("00.0000"))
            Next
            ofile.WriteLine()
        Next

        For _j = 0 To _discDS.OutData.GetUpperBound(1)
            ofile.WriteLine("dvar" & _j + 1)
        Next

        For _i = 0 To _discDS.OutData.GetUpperBound(0)
            ' Data row _i is paired with RowTitles(_i + 1).
            ofile.WriteLine(_discDS.RowTitles(_i + 1))
        Next _i
        For _j = 0 To _discDS.ColumnTitles.GetUpperBound(0)
        Next _j
        ofile.Flush()
        ofile.Close()
    End Sub
    ''' <summary>
    ''' The discriminant analysis function only takes one cluster at a time
    ''' The way I get around this is to construct a temporary Excel table consisting of
    ''' the columns A and B total probabilities.  I prepare the diagnostic file so that
    ''' column A should be the cluster to discriminate and column B is ignored.  The discriminant function takes columns
    ''' A, B, c..z as inputs and leads to 4 tables of discriminant analysis.  It accepts these from
    ''' a diagnostic file.  So, I prepare a diagnostic file in the temporary work space and digest 
    ''' the 4 outputs into an excel sheet.
    ''' </summary>
    ''' <param name="cls">The class to analyze</param>
    ''' <remarks>
    ''' </remarks>
    ''' 
    Sub RunDiscriminant(ByVal cls As Integer)
        Dim seg As New Cluster

        Dim numSeg, numRows, numAttr, sig As Long
        Dim badDisc As Long
        Dim ret As Long
        Dim fOutput, diagFile, diaFN As String

        Dim i As Integer

        numSeg = _skipList(cls + 1) - _skipList(cls)
        numRows = _rowCount
        numAttr = Me._attrCountDisc
        sig = Me.discrmSig

        Dim offsets(numSeg) As Double

        fOutput = System.IO.Path.GetTempFileName
        diagFile = System.IO.Path.GetTempFileName
        diaFN = System.IO.Path.GetTempFileName
        For i = 0 To numSeg - 1
            ' Prior proportions per cluster. For example, sizes 30, 50, 20 out of 100 rows give
            ' 0.3, 0.5, 0.2.
            offsets(i) = __clusterSizes(i) / numRows
        Next

        Dim gp(_rowCount - 1) As Integer


        For i = 0 To _rowCount - 1
            ' Memberships are 0-based here, but the groups passed to the DLL are 1-based.
            gp(i) = __clusterMembership(i) + 1
        Next

        ' gp(0) and offsets(0) are passed ByRef so the DLL receives the start of each array.
        ' FillSolutionSizes(cls) must have run to fill them.
        LATENT_DISCRM(badDisc, ret, _theDiscDatFile, diaFN, diagFile, _
                numRows, numAttr, numSeg, sig, ClassId, fOutput, gp(0), offsets(0))
        ' A failed analysis leaves no diagnostics to read, so its code is shown and thrown.
        If badDisc <> 0 Then
            Dim str As String = FortranErrorDat.ToString(CInt(badDisc))
            MsgBox(str, MsgBoxStyle.Exclamation, "Marketing Engineering for Excel Error")
            Throw New ApplicationException(str)
        End If

        Me.CreateDiscData(diagFile, cls)

        ' The diagnostic file is parsed into a sheet and the classification file into the
        ' __classify fields. Both are removed afterwards. _theDiscDatFile is kept for later
        ' solutions.
        seg.GetClassifyDataFromList(Nothing, diaFN, __classifyng, __classifynum, _
                            __classifym, __classifytotal, __classifycproj)

        System.IO.File.Delete(diagFile)
        System.IO.File.Delete(diaFN)
        System.IO.File.Delete(fOutput)
    End Sub

    Public Sub CreateDiscData(ByRef theDiagFile As String, ByVal cls As Integer)
        Dim str As String
        Dim bFound As Boolean
        Dim Fields(2, 1) As Integer
        Dim i, row, col As Integer, cellValue As Object
        Dim offset As Integer
        ' Here numAttr is the class count of the solution, and it sizes the confusion matrix.
        Dim numAttr As Long = _skipList(cls + 1) - _skipList(cls)
        ' Columns 1 to 3 get format 1 (general) when the text is split.
        Fields(0, 0) = 1 : Fields(0, 1) = 1
        Fields(1, 0) = 2 : Fields(1, 1) = 1
        Fields(2, 0) = 3 : Fields(2, 1) = 1

        ' A sheet with this name must not already exist in the active workbook. The sheet is
        ' deleted at the end.
        Dim sn As String = "dia" & cls
        Dim _xlSheet As Excel.Worksheet

        With xlApp.ActiveWorkbook
            .Worksheets.Add()
            .ActiveSheet.Name = sn
            .Sheets(sn).Activate()
            .Sheets(sn).Cells.ClearContents()
            .Sheets(sn).Range("A1").Activate()
            _xlSheet = .ActiveSheet
        End With

        ' File number 1 is hard-coded. It is closed first in case it was left open, because
        ' FileOpen on an open number fails.
        FileClose(1)
        FileOpen(1, theDiagFile, OpenMode.Input, OpenAccess.Read)

        row = 1
        offset = 0
        bFound = False

        __bDiscrmFuncsAvail = False
        While Not EOF(1)
            str = LineInput(1)
            ' row runs one ahead of offset (it is 2 when the first line is written at offset 0).
            ' Each name is therefore placed two rows below its marker line. All later Offset
            ' arithmetic counts from that point.
            row = row + 1

            xlApp.ActiveWorkbook.Sheets(sn).Range("A1").offset(offset, 0).Value = str
            offset = offset + 1
            ' The marker lines are matched exactly, including the leading space. Any change in the
            ' DLL's wording leaves the names undefined and the reads below fail.
            If str = " Diagnostics for Discriminant Analysis" Then
                xlApp.Sheets(sn).Range("A1").offset(row, 0).Name = "DiscriStart" & cls
                bFound = True
            End If
            ' Confusion table (actual versus predicted classes)
            If str = " Actual                       Predicted cluster" Then
                xlApp.Sheets(sn).Range("A1").offset(row, 0).Name = "Confusion" & cls
                bFound = True
            End If

            If str = " Correlation of variables with each significant discriminant function" Then
                xlApp.Sheets(sn).Range("A1").offset(row, 1).Name = "DiscriFuncs" & cls
                __bDiscrmFuncsAvail = True
            End If

        End While
        FileClose(1)

        'Set up variables for discriminant function analysis
        'Parse the diagnostic file
        xlApp.ActiveWorkbook.ActiveSheet.Columns("A:A").Select()
        ' Splitting on runs of spaces puts each token of a line in its own cell. The Offset reads
        ' below depend on this.
        xlApp.Selection.TextToColumns(Destination:=xlApp.Range("A1"), DataType:=Excel.XlTextParsingType.xlDelimited, _
            TextQualifier:=Excel.XlTextQualifier.xlTextQualifierDoubleQuote, ConsecutiveDelimiter:=True, TAB:=False, _
            Semicolon:=False, Comma:=False, Space:=True, Other:=False, fieldInfo:=Fields)
        xlApp.Range("A1").Select()

        ' find the biggest FF
        __discfuncMax = 0
        ' The number of discriminant functions is the count of consecutive non-empty cells in
        ' column B, starting three rows below DiscriStart. An empty cell reads as Nothing.
        cellValue = xlApp.ActiveWorkbook.Sheets(sn).Range("DiscriStart" & cls).Offset(3 + __discfuncMax, 1).Value
        Do Until IsNothing(cellValue)
            __discfuncMax = __discfuncMax + 1
            cellValue = xlApp.ActiveWorkbook.Sheets(sn).Range("DiscriStart" & cls).Offset(3 + __discfuncMax, 1).Value
        Loop

        ReDim __varExplDisc(__discfuncMax)
        ReDim __cumSig(__discfuncMax)
        'We need the confusion matrix sized by the number of classes.
        ReDim __confusion(numAttr, numAttr + 1)
        ReDim __discFuncs(_attrCountDisc, __discfuncMax)

        For i = 0 To __discfuncMax - 1
            __varExplDisc(i) = xlApp.ActiveWorkbook.Sheets(sn).Range("DiscriStart" & cls).Offset(3 + i, 2).Value
            __cumSig(i) = xlApp.ActiveWorkbook.Sheets(sn).Range("DiscriStart" & cls).Offset(3 + i, 4).Value
        Next
        For row = 0 To numAttr - 1
            For col = 0 To numAttr
                ' Each actual cluster takes two lines in the parsed text, so rows are read two
                ' apart. Column 3 + col holds the case count (col = 0) followed by the predicted
                ' counts.
                __confusion(row, col) = xlApp.ActiveWorkbook.Sheets(sn).Range("Confusion" & cls).Offset(2 * row, 3 + col).Value
            Next
        Next

        __discFuncSig = __discfuncMax
        If __bDiscrmFuncsAvail Then
            For row = 0 To _attrCountDisc - 1
                str = xlApp.ActiveWorkbook.Sheets(sn).Range("DiscriFuncs" & cls).Offset(2 + row, 0).Value
                ' The label of each row is read back as "dvarN", as written by
                ' GrabDiscriminantData. Dropping the four-letter prefix leaves the 1-based
                ' variable number, which is stored in column 0 and later indexes ColumnTitles.
                str = str.Substring(4)
                __discFuncs(row, 0) = CInt(str)
                For col = 1 To __discFuncSig
                    ' Now two lines for each variable.
                    cellValue = xlApp.ActiveWorkbook.Sheets(sn).Range("DiscriFuncs" & cls).Offset(2 + row, col).Value
                    ' The first empty cell in a row ends that row and lowers __discFuncSig by one.
                    ' Functions past __discFuncSig are later shown as "N/A".
                    If cellValue Is Nothing Then
                        __discFuncSig = __discFuncSig - 1
                        Exit For
                    Else
                        __discFuncs(row, col) = CDbl(cellValue)
                    End If
                Next col
            Next row
        End If
        ' now, delete the diagnistics sheet
        xlApp.ActiveWorkbook.Sheets(sn).Delete()
    End Sub

    ''' <summary>
    ''' Fills the cluster sizes, memberships and averages for the given solution.
    ''' </summary>
    ''' 
    Sub FillSolutionVars(ByVal cls As Integer)
        FillSolutionSizes(cls)
        FillSolutionAverages(cls)
    End Sub

    Public Sub FillSolutionSizes(ByVal cls As Integer)
        Dim i As Integer, j As Integer

        ReDim __clusterSizes(_skipList(cls + 1) - _skipList(cls))
        ' This records, for each respondent, the class with the highest posterior probability.
        ' Ties go to the lower index because the comparison is strict. FillSolutionAverages,
        ' RunDiscriminant and the Create* tables all depend on the result.
        ReDim __clusterMembership(_rowCount)
        Array.Clear(__clusterSizes, 0, __clusterSizes.Length)

        For i = 0 To _rowCount - 1
            Dim sum As Double = 0
            Dim maxProb As Double = -1
            Dim maxIndex As Integer = -1
            For j = 0 To _skipList(cls + 1) - _skipList(cls) - 1
                sum += probabilities(j + _skipList(cls), i)
                If (maxProb < probabilities(j + _skipList(cls), i)) Then
                    maxProb = probabilities(j + _skipList(cls), i)
                    maxIndex = j
                End If
            Next
            ' A row whose probabilities do not sum to 1 within 0.01 is only traced. It is still
            ' assigned.
            If Math.Abs(sum - 1) > 0.01 Then Trace.WriteLine("Total prob for " & i & " is " & sum)
            __clusterSizes(maxIndex) += 1
            __clusterMembership(i) = maxIndex
        Next
        ' The extra last element holds the total row count. FillSolutionAveragesDisc divides the
        ' overall row by this value, which turns its sums into overall means.
        __clusterSizes(_skipList(cls + 1) - _skipList(cls)) = _rowCount
    End Sub


    Public Sub FillSolutionAverages(ByVal cls As Integer)
        Dim sumSqr() As Double
        Dim numSegs As Integer
        Dim row, col As Integer
        Dim value As Double
        Dim cell As Object
        Dim counts(,) As Integer
        ReDim __variance(_attrCount)
        numSegs = _skipList(cls + 1) - _skipList(cls)
        ReDim __clusterAvgs(_skipList(cls + 1) - _skipList(cls), _attrCount)
        ReDim counts(numSegs, _attrCount)
        ReDim sumSqr(_attrCount)
        Array.Clear(sumSqr, 0, sumSqr.Length)

        For row = 0 To _rowCount - 1
            For col = 0 To _attrCount - 1 ' Get each segm variable
                If dType(col) = DataType.Real Or dType(col) = DataType.Location Then
                    ' The data start at row 2 and column 2 of the range, skipping the header row
                    ' and the ID column.
                    cell = _dataRng.Cells(row + 2, col + 2).value
                    If cell Is Nothing Then Continue For
                    value = cell
                    counts(__clusterMembership(row), col) += 1
                    counts(numSegs, col) += 1
                    __clusterAvgs(__clusterMembership(row), col) += value
                    ' use extra row for overall numbers
                    __clusterAvgs(numSegs, col) = __clusterAvgs(numSegs, col) + value
                    sumSqr(col) = sumSqr(col) + value * value
                ElseIf dType(col) = DataType.Discrete Then

                End If
            Next
        Next
        For col = 0 To _attrCount - 1
            If dType(col) = DataType.Real Or dType(col) = DataType.Location Then
                ' Sample variance from running sums: (Σx² - (Σx)²/n) / (n - 1). For the values 1,
                ' 2, 3 this is (14 - 36/3) / 2 = 1. Math.Abs removes a tiny negative left by
                ' rounding. It must be computed before the loop below turns the overall sums into
                ' means.
                __variance(col) = Math.Abs((sumSqr(col) - (__clusterAvgs(numSegs, col) * __clusterAvgs(numSegs, col)) / counts(numSegs, col)) / (counts(numSegs, col) - 1))
            ElseIf dType(col) = DataType.Discrete Then
            End If
        Next col

        Dim i As Integer
        ' i runs through numSegs inclusive, so the overall row is divided by
        ' counts(numSegs, col), the number of non-blank cells in the column.
        For i = 0 To numSegs
            For col = 0 To _attrCount
                If dType(col) = DataType.Real Or dType(col) = DataType.Location Then
                    ' Calc avgs
                    If counts(i, col) > 0 Then
                        __clusterAvgs(i, col) = __clusterAvgs(i, col) / counts(i, col)
                    Else
                        __clusterAvgs(i, col) = 0.0
                    End If

                ElseIf dType(col) = DataType.Real Then
                End If
            Next
        Next
    End Sub

    Public Sub FillSolutionAveragesDisc(ByVal cls As Integer)
        ' Takes care of discrimination variables.
        Dim sumSqr() As Double
        Dim numSegs As Integer
        Dim row, col As Integer
        Dim value As Double

        ReDim __varianceDisc(_attrCountDisc)
        numSegs = _skipList(cls + 1) - _skipList(cls)
        ReDim __clusterAvgsDisc(_skipList(cls + 1) - _skipList(cls), _attrCountDisc)
        ReDim sumSqr(_attrCountDisc)
        Array.Clear(sumSqr, 0, sumSqr.Length)

        For row = 0 To _rowCount - 1
            For col = 0 To _attrCountDisc - 1
                ' The screened discriminant rows are assumed to hold the same respondents in the
                ' same order as the segmentation range. Row r is given the cluster of segmentation
                ' row r.
                value = _discDS.OutData(row, col)
                ' do this for cluster-dependent averages
                __clusterAvgsDisc(__clusterMembership(row), col) += value
                ' do this for overall averages.  Use extra row for overall 
                ' numbers
                __clusterAvgsDisc(numSegs, col) += value
                sumSqr(col) += value * value
            Next
        Next
        For col = 0 To _attrCountDisc - 1
            __varianceDisc(col) = Math.Abs((sumSqr(col) - (__clusterAvgsDisc(numSegs, col) * __clusterAvgsDisc(numSegs, col)) / _rowCount) / (_rowCount - 1))
        Next col

        Dim i As Integer
        For i = 0 To numSegs
            For col = 0 To _attrCountDisc
                ' Calc avgs
                If __clusterSizes(i) > 0 Then
                    __clusterAvgsDisc(i, col) /= __clusterSizes(i)
                Else
                    __clusterAvgsDisc(i, col) = 0.0
                End If
            Next
        Next
    End Sub

    Public Sub CreateSegmentSizes(ByRef wks As Excel.Worksheet, ByRef line As Integer, ByVal cls As Integer)
        Dim i As Integer

        Dim nc As Integer = _skipList(cls + 1) - _skipList(cls)
        wks.Range("A:A").ColumnWidth = 2
        wks.Range("B:B").ColumnWidth = 20.71
        Call Utils.FormatGrid(wks, line, 2, 2, nc, "Cluster Sizes", _
        "The following table lists the size of the population and of each segment, in both absolute and relative values.", _
         0, "Cluster", "Size")
        line = line + 2

        wks.Cells(line + 1, 2).Value = "Number of observations"
        wks.Cells(line + 2, 2).Value = "Proportion"
        For i = 0 To nc - 1
            wks.Cells(line, 3 + i).Value = "Cluster " & i + 1
            wks.Cells(line + 1, 3 + i).Value = __clusterSizes(i)
            wks.Cells(line + 2, 3 + i).Value = __clusterSizes(i) / _rowCount
        Next
        line = line + 3
    End Sub

    Public Sub CreateDiscSig(ByRef wks As Excel.Worksheet, ByRef line As Integer, ByVal cls As Integer)
        Dim cum As Double ' for cumulative variance explained
        Dim k, cnt As Integer

        cnt = _skipList(cls + 1) - _skipList(cls)
        Call Utils.FormatGrid(wks, line, 2, __discfuncMax, 3, "Variance and significance of the discrimination functions", _
       "Means of each segmentation variable for each segment", 0, "Discrimination Function", "Statistic")
        line = line + 2
        cum = 0.0
        wks.Cells(line, 3).Value = "% of variance"
        wks.Cells(line, 4).Value = "% of cumulative variance"
        wks.Cells(line, 5).Value = "Significance Level"
        line = line + 1
        For k = 0 To __discfuncMax - 1
            wks.Cells(line, 2).Value = k + 1
            wks.Cells(line, 3).Value = __varExplDisc(k)
            cum = cum + __varExplDisc(k)
            wks.Cells(line, 4).Value = cum
            wks.Cells(line, 5).Value = __cumSig(k)
            line = line + 1
        Next
        line = line + 2
    End Sub

    Public Sub CreateDiscConfusion(ByRef wks As Excel.Worksheet, ByRef line As Integer, ByVal cls As Integer)
        Dim i As Integer, j As Integer
        Dim numAttr As Integer

        numAttr = _skipList(cls + 1) - _skipList(cls)

        Call Utils.FormatGrid(wks, line, 2, numAttr, numAttr + 1, "Confusion Matrix", _
                    "Ability of discrimination function to place repondents into their assigned cluster.", _
                                0, "Actual Cluster", "Assigned Cluster")
        line = line + 2
        For i = 0 To numAttr - 1
            wks.Cells(1 + line + i, 2).Value = "CL" & i + 1
            wks.Cells(line, 4 + i).Value = "CL" & i + 1
        Next
        wks.Cells(line, 3).Value = "# of cases"
        line = line + 1
        For i = 0 To numAttr - 1
            For j = 0 To numAttr
                wks.Cells(line, 3 + j).Value = __confusion(i, j)
                ' Column 0 holds the case count, so the diagonal cell for actual cluster i is
                ' column j = i + 1.
                If i = j - 1 Then
                    wks.Cells(line, 3 + j).Font.Bold = True
                End If
            Next j
            line = line + 1
        Next i
        line = line + 2
        Call Utils.FormatSubGrid(wks, line, 2, numAttr, numAttr + 1, "Actual Cluster / Assigned Cluster")
        For i = 0 To numAttr - 1
            wks.Cells(1 + line + i, 2).Value = "CL" & i + 1
            wks.Cells(line, 4 + i).Value = "CL" & i + 1
        Next
        wks.Cells(line, 3).Value = "# of cases"
        line = line + 1
        For i = 0 To numAttr - 1
            For j = 0 To numAttr
                If j > 0 Then

                    wks.Cells(line, 3 + j).NumberFormat = "0.00%"
                    ' Each row's percentage is relative to its case count in column 0.
                    wks.Cells(line, 3 + j).Value = __confusion(i, j) / __confusion(i, 0)
                Else
                    wks.Cells(line, 3 + j).Value = __confusion(i, j)
                End If
                If i = j - 1 Then
                    wks.Cells(line, 3 + j).Font.Bold = True
                End If
            Next j
            line = line + 1
        Next i
        line = line + 2
    End Sub

    Public Sub CreateDiscFunc(ByRef wks As Excel.Worksheet, ByRef line As Integer, ByVal cls As Integer)
        Dim nc As Integer
        Dim i, j, k As Integer

        If Not __bDiscrmFuncsAvail Then
            wks.Cells(line, 2).Value = "No discriminant functions were statistically significant."
            line = line + 2
            Exit Sub
        End If
        nc = _skipList(cls + 1) - _skipList(cls)
        Call Utils.FormatGrid(wks, line, 2, _attrCountDisc, __discfuncMax, "Discriminant Functions", _
                "Correlation of variables with each significant discriminant function (significance level < 0.05)", 0, "Variable", "Function")
        line = line + 2
        For j = 1 To __discfuncMax
            wks.Cells(line, j + 2).Value = "Func" & j
        Next
        line = line + 1
        For i = 0 To _attrCountDisc - 1
            ' k is the 1-based variable number recovered from the "dvarN" label, so ColumnTitles
            ' is indexed from 1.
            k = __discFuncs(i, 0)
            wks.Cells(line, 2).Value = _discDS.ColumnTitles(k)
            For j = 1 To __discfuncMax
                If j <= __discFuncSig Then
                    wks.Cells(line, 2 + j).Value = __discFuncs(i, j)
                Else
                    wks.Cells(line, 2 + j).Value = "N/A"
                End If
            Next
            line = line + 1
        Next i
        line = line + 2
    End Sub

    Public Sub CreateSeedLine(ByRef wks As Excel.Worksheet, ByRef line As Integer)
        Dim str As String
        Dim currTime As Date

        currTime = Date.Now()

        wks.Cells(line, 2).Value = "Created " & currTime.ToLongDateString & " at " & currTime.ToLongTimeString & " with seed " & seed & "."
        line += 1

        str = String.Empty
        str = "Maximum number of segments: "
        If maxClass > 0 Then str &= maxClass & "; " Else str &= "Unspecified; "

        str &= "Starting number of segments: "

        If startJ > 0 Then str &= startJ & "." Else str &= "Unspecified."

        wks.Cells(line, 2).Value = str
        line += 1
    End Sub

    Public Sub CreateClassifyTables(ByRef wks As Excel.Worksheet, ByRef line As Integer)
        Dim seg As New Cluster

        seg.CreateClassifySheet(xlApp, wbOut, wks, __classifyng, __classifynum, _
                       __classifym, __classifytotal, __classifycproj, _discDS.ColumnTitles, line, False)
        line = line + 12 + __classifyng + __classifym
    End Sub

    Public Sub CreateSegmentAverages(ByRef wks As Excel.Worksheet, ByRef line As Integer, ByVal cls As Integer)
        Dim i, j, index As Integer
        Dim k As Integer
        Dim nc As Integer = _skipList(cls + 1) - _skipList(cls)


        ' compute line offsets
        Dim offset As Integer = 0 ' do not display missing data if false.  This is currently not checked.

        For i = 0 To _attrCount - 1
            If dType(i) <> DataType.Real And dType(i) <> DataType.Location Then
                offset = offset + 1
            End If
        Next
        Call Utils.FormatGrid(wks, line, 2, _attrCount - offset, nc + 1, "Segmentation Variables", _
                "Means of each segmentation variable for each segment", 0, "Segmentation Variable", "Cluster")

        line = line + 2
        For i = 0 To nc
            ' check to see if real
            offset = 0
            If i < nc Then
                index = i + 1
            Else
                index = 0
            End If
            If index > 0 Then
                wks.Cells(line, 4 + i).Value = "Cluster " & i + 1
            End If
            For j = 0 To _attrCount - 1 ' Get each segm variable
                If (dType(j) = DataType.Real Or dType(j) = DataType.Location) Then
                    ' Subtracting offset packs the Real and Location variables onto consecutive
                    ' rows, skipping the others. For the types Real, Discrete, Real the values go
                    ' to rows line + 1 and line + 2.
                    wks.Cells(line - offset + j + 1, 3 + index).Value = __clusterAvgs(i, j)
                    ' Means are flagged when they lie outside the overall mean ± z·sd/√n, n being
                    ' the cluster size.
                    ' Here z is 1.96 (bold) or 2.576 (bold italic), the two-sided 95% and 99%
                    ' normal quantiles. Red (ColorIndex 3) marks a mean below the overall mean and
                    ' green (10) a mean above it.
                    If __clusterAvgs(i, j) < __clusterAvgs(nc, j) - 1.96 * Math.Sqrt(__variance(j)) / Math.Sqrt(__clusterSizes(i)) Then
                        If __clusterAvgs(i, j) < __clusterAvgs(nc, j) - 2.576 * Math.Sqrt(__variance(j)) / Math.Sqrt(__clusterSizes(i)) Then
                            wks.Cells(line - offset + j + 1, 3 + index).Font.FontStyle = "Italic"
                        End If
                        wks.Cells(line - offset + j + 1, 3 + index).Font.Bold = True
                        wks.Cells(line - offset + j + 1, 3 + index).Font.ColorIndex = 3
                    ElseIf __clusterAvgs(i, j) > __clusterAvgs(nc, j) + 1.96 * Math.Sqrt(__variance(j)) / Math.Sqrt(__clusterSizes(i)) Then
                        If __clusterAvgs(i, j) > __clusterAvgs(nc, j) + 2.576 * Math.Sqrt(__variance(j)) / Math.Sqrt(__clusterSizes(i)) Then
                            wks.Cells(line - offset + j + 1, 3 + index).Font.FontStyle = "Italic"
                        End If
                        wks.Cells(line - offset + j + 1, 3 + index).Font.Bold = True
                        wks.Cells(line - offset + j + 1, 3 + index).Font.ColorIndex = 10
                    End If

                Else
                    offset += 1 ' unreals don't get displayed
                End If
            Next
        Next
        wks.Cells(line, 3).Value = "Overall"
        offset = 0

        For j = 0 To _attrCount - 1
            If dType(j) = DataType.Real Or dType(j) = DataType.Location Then
                wks.Cells(line - offset + j + 1, 2).value = _dataRng(1, j + 2).Value
            Else : offset += 1
            End If
        Next j
        line = line + (_attrCount - offset + 1)

        If offset > 0 Then ' if there are discrete variables
            For i = 0 To _attrCount - 1
                If dType(i) = DataType.Discrete Then
                    If dictionary(i) Is Nothing Then
                        WriteDictionary(i)
                    End If
                    Call Utils.FormatSubGrid(wks, line, 2, dictionary(i).Count, nc + 1, _dataRng(1, i + 2).Value)
                    wks.Cells(line, 3).Value = "Overall"

                    For index = 0 To nc - 1
                        wks.Cells(line, 4 + index).Value = "Cluster " & index + 1
                    Next
                    j = dictionary(i).Count

                    For jj As Integer = 0 To j - 1
                        wks.Cells(line + 1 + jj, 2).Value = dictionary(i)(jj)
                    Next

                    Dim ncounts(j, nc) As Double
                    Dim conc As String
                    Dim tot As Integer = 0

                    For r As Integer = 0 To _rowCount - 1
                        ' The lookup uses the string form, matching how dictionary entries were
                        ' stored.
                        If _dataRng.Cells(r + 2, i + 2).Value Is Nothing Then Continue For
                        conc = _dataRng.Cells(r + 2, i + 2).Value.ToString
                        k = dictionary(i).IndexOf(conc)
                        If k >= 0 Then
                            tot += 1
                            ncounts(k, 0) = ncounts(k, 0) + 1
                            ncounts(k, __clusterMembership(r) + 1) += 1
                            ' Row j, one past the last category, accumulates per-cluster totals of
                            ' the counted cells. These totals are the divisors for the cluster
                            ' columns below.
                            ncounts(j, __clusterMembership(r) + 1) += 1
                        End If
                    Next
                    For jj As Integer = 0 To dictionary(i).Count - 1
                        For a As Integer = 0 To nc
                            If (a = 0) Then
                                ' Column 0 becomes the share of all counted respondents. Each
                                ' cluster column becomes the share within that cluster. For
                                ' example, 3 of the 10 members of a cluster gives 0.3. When tot is
                                ' 0 the division yields NaN.
                                ncounts(jj, a) /= tot
                            Else
                                If ncounts(j, a) > 0.0 Then
                                    ncounts(jj, a) /= ncounts(j, a)
                                Else : ncounts(jj, a) = 0.0
                                End If
                            End If
                            wks.Cells(line + 1 + jj, 3 + a).Value = ncounts(jj, a)
                        Next
                    Next

                    line = line + (dictionary(i).Count + 1)
                End If
            Next
        End If
    End Sub

    Public Sub CreateSegmentAveragesDisc(ByRef wks As Excel.Worksheet, ByRef line As Integer, ByVal cls As Integer)
        Dim i, j, index As Integer
        Dim nc As Integer = _skipList(cls + 1) - _skipList(cls)

        ' compute line offsets
        Call Utils.FormatGrid(wks, line, 2, _attrCountDisc, nc + 1, "Discrimination Variables", _
                        "Means of each discrimination variable for each segment", _
                        0, "Discrimination Variable", "Cluster")
        line = line + 2
        For i = 0 To nc
            ' check to see if real
            If i < nc Then
                index = i + 1
            Else
                index = 0
            End If
            If index > 0 Then
                wks.Cells(line, 4 + i).Value = "Cluster " & i + 1
            End If
            For j = 0 To _attrCountDisc - 1 ' Get each segm variable
                wks.Cells(line + j + 1, 3 + index).Value = __clusterAvgsDisc(i, j)
                If __clusterAvgsDisc(i, j) < __clusterAvgsDisc(nc, j) - 1.96 * Math.Sqrt(__varianceDisc(j)) / Math.Sqrt(__clusterSizes(i)) Then
                    If __clusterAvgsDisc(i, j) < __clusterAvgsDisc(nc, j) - 2.576 * Math.Sqrt(__varianceDisc(j)) / Math.Sqrt(__clusterSizes(i)) Then
                        wks.Cells(line + j + 1, 3 + index).Font.FontStyle = "Italic"
                    End If
                    wks.Cells(line + j + 1, 3 + index).Font.Bold = True
                    wks.Cells(line + j + 1, 3 + index).Font.ColorIndex = 3
                ElseIf __clusterAvgsDisc(i, j) > __clusterAvgsDisc(nc, j) + 1.96 * Math.Sqrt(__varianceDisc(j)) / Math.Sqrt(__clusterSizes(i)) Then
                    If __clusterAvgsDisc(i, j) > __clusterAvgsDisc(nc, j) + 2.576 * Math.Sqrt(__varianceDisc(j)) / Math.Sqrt(__clusterSizes(i)) Then
                        wks.Cells(line + j + 1, 3 + index).Font.FontStyle = "Italic"
                    End If
                    wks.Cells(line + j + 1, 3 + index).Font.Bold = True
                    wks.Cells(line + j + 1, 3 + index).Font.ColorIndex = 10
                End If
            Next
        Next
        wks.Cells(line, 3).Value = "Overall"
        For j = 1 To _attrCountDisc
            ' ColumnTitles is read from index 1, matching RowTitles' offset.
            wks.Cells(line + j, 2).value = _discDS.ColumnTitles(j)
        Next

        line = line + (_attrCountDisc + 1)
    End Sub

    ''' <summary>
    ''' Creates table showing cluster membership for each observation
    ''' in a worksheet, with the probability of belonging to each cluster.
    ''' </summary>
    ''' <param name="wks">The worksheet upon which to create table.</param>
    ''' <param name="line">Line on which to start creating table.</param>
    ''' <param name="cls">The solution index.</param>
    ''' <remarks></remarks>
    Public Sub CreateSegmentMembership(ByRef wks As Excel.Worksheet, ByRef line As Integer, ByVal cls As Integer)
        Dim indices(,) As Object, i As Integer
        Dim j As Integer
        Dim nc As Integer
        Dim k As Integer
        Dim outMatrix(,) As Object
        Dim rng As Excel.Range
        nc = _skipList(cls + 1) - _skipList(cls)


        Call Utils.FormatGrid(wks, line, 2, _rowCount, nc + 1, "Cluster Members", _
                        "The following table lists the probabilities of each observation belonging to each of the " & (nc) & " clusters.", 2, "Observation", "Cluster solution")
        line = line + 2
        wks.Cells(line, 2).Value = "The last column lists the cluster to which the corresponding observation has the highest probability of belonging."
        line = line + 1
        wks.Cells(line, 2).Value = "The probabilities are computed using a ""posterior Bayesian probability distribution ."""
        line = line + 1

        For i = 0 To _skipList(cls + 1) - _skipList(cls) - 1
            wks.Cells(line, 3 + i).value = "Cluster " & i + 1
        Next i
        wks.Cells(line, 3 + i).value = "Cluster membership"
        line = line + 1

        ReDim outMatrix(_rowCount, nc + 1)

        ReDim indices(_rowCount, 1)


        rng = xlApp.Range( _
                      _dataRng.Cells(2, 1), _
                      _dataRng.Cells(1 + _rowCount, 1))
        ' A multi-cell range's Value is a 1-based 2D array, hence indices(i + 1, 1).
        indices = rng.Value

        For i = 0 To _rowCount - 1
            outMatrix(i, 0) = indices(i + 1, 1)
            For j = 0 To nc - 1
                outMatrix(i, j + 1) = probabilities(j + _skipList(cls), i)
            Next
            outMatrix(i, nc + 1) = __clusterMembership(i) + 1
        Next
        ' The target spans _rowCount + 1 rows and nc + 2 columns, matching outMatrix's bounds.
        ' Writing it in one assignment avoids a call per cell.
        With xlApp.Range( _
                      wks.Cells(line, 2), _
                      wks.Cells(line + _rowCount, 3 + nc))
            .Value = outMatrix
        End With
        ' Bold the cluster membership.
        For k = 0 To _rowCount - 1
            For j = 0 To nc - 1
                ' Column j + 3 holds cluster j, so only the assigned cluster's probability is
                ' bolded.
                If (j = __clusterMembership(k)) Then wks.Cells(k + line, j + 3).Font.Bold = True
            Next
        Next
        line = line + _rowCount
    End Sub


    Public Sub run_report()

        Dim retCode As Integer = 42

        WriteRParams(tfn & ".r-params")

        ' WriteRParams must run first because it sets _maxClasses and _skipList. The first index
        ' is the class slot and the second the respondent row. Passing element (0, 0) ByRef gives
        ' the DLL the start of the whole block.
        probabilities = New Double(_maxClasses, _rowCount - 1) {}
        ' As with the search, only a return of 1 counts as success. Any other code is shown and
        ' thrown, so no report is built from the unfilled probabilities.
        Dim ret As Integer = autoclass_nasa_wrapper(22, tfn & ".results-bin", tfn & ".search", tfn _
                                     & ".r-params", "", DLLpath, retCode, probabilities(0, 0))
        If ret <> 1 Then
            Dim str As String = AutoClassException(ret)
            MessageBox.Show(str, "Exception", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Throw New ApplicationException(str)
        End If

    End Sub

    Sub run_predict()
        Dim retParam2 As Double ' not used in lisp predict function.
        Dim retCode As Integer

        retCode = 42
        retParam2 = 3.1415
        autoclass_nasa_wrapper(33, "", "", "", "", DLLpath, retCode, retParam2)

    End Sub

    Private Function GetRange() As Boolean
        Dim seg As New Cluster

        Dim defRange As String = seg.GetDefaultSegmentationRange(xlApp.ActiveWorkbook)
        Dim InRange As Object = xlApp.InputBox("Please choose range.  First row should contain attributes.  First column should contain respondent IDs", Default:=defRange, Type:=8)
        _dColIdx = 1
        _dRowIdx = 1
        ' Cancel returns False rather than a Range, which takes the False path.
        If TypeOf InRange Is Excel.Range Then
            _dataRng = InRange
            wbData = xlApp.ActiveWorkbook
            Return True
        End If

        Return False
    End Function
    Private Sub SetAttributes()
        Dim attr1 As Integer
        _defaultModel = ModelType.Single_normal_cn
        ' The counts exclude the header row and the ID column. A 101 × 6 range gives 100 rows and
        ' 5 attributes.
        _attrCount = _dataRng.Columns.Count - _dColIdx
        _rowCount = _dataRng.Rows.Count - _dRowIdx

        ReDim attrNames(_attrCount)
        ReDim mType(_attrCount)
        ReDim dType(_attrCount)
        ReDim dRange(_attrCount)
        ReDim dZero(_attrCount)
        ReDim dError(_attrCount)


        For attr1 = 0 To _attrCount - 1
            ' These defaults only size and seed the arrays. WriteDB2File replaces the types from
            ' the data.
            mType(attr1) = ModelType.DefaultModel
            dType(attr1) = DataType.Real
            dError(attr1) = 0.01
            dZero(attr1) = 0.0
        Next
    End Sub

    Private Sub GetAttributes()
        Dim attr1 As Long

        For attr1 = 0 To _attrCount - 1
            attrNames(attr1) = _dataRng.Cells(1, 1 + _dColIdx + attr1).Value
        Next
    End Sub

    Function GetNumReports() As Integer
        Return _numReports
    End Function

    ''' <summary>
    ''' Limit number of variables to 9 to avoid excessive computation on slow machines
    ''' If more than 9 variables are available, they can be paged through by unchecking
    ''' less important variables
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CanRunDisc(ByVal cls As Integer) As Boolean
        Dim ns As Integer
        ns = _skipList(cls + 1) - _skipList(cls)
        ' This checks the class count of the solution (at most 9); a larger solution is reported
        ' without discrimination.
        If (ns <= 9) Then Return True Else Return False
    End Function

    Private Sub WriteSParams(ByRef fn As String)
        If System.IO.File.Exists(fn) Then System.IO.File.Delete(fn)

        If Not System.IO.File.Exists(fn) Then
            Dim ofile As System.IO.StreamWriter = System.IO.File.CreateText(fn)
            ofile.WriteLine("force_new_search_p = true")
            ofile.WriteLine("break_on_warnings_p = false")
            ofile.WriteLine("interactive_p = false")
            ofile.WriteLine("max_n_tries = 250")
            ofile.WriteLine("n_save = " & nSave)
            ofile.WriteLine("n_final_summary " & nSave)
            ' fixed_j is written only when a starting class count was chosen.
            If startJ > 0 Then
                ofile.WriteLine("fixed_j = " & startJ)
            End If
            ofile.Flush()
            ofile.Close()
        End If
    End Sub

    Private Sub WriteRParams(ByRef fn As String)
        If System.IO.File.Exists(fn) Then System.IO.File.Delete(fn)

        Dim str As String
        Dim bFirst As Boolean = True
        _maxClasses = 0
        _numReports = 0
        ReDim _ReportIDs(nSave)

        If Not System.IO.File.Exists(fn) Then
            Dim ofile As System.IO.StreamWriter = System.IO.File.CreateText(fn)
            ofile.WriteLine("break_on_warnings_p = false")
            str = "clsf_n_list = "
            For i As Integer = 0 To nSave - 1
                If ReportSelection(i) Then
                    _maxClasses = _maxClasses + NumClasses(i)
                    ' Each selected solution appends its class count to a running prefix sum, so
                    ' slots _skipList(k) to _skipList(k + 1) - 1 of probabilities belong to the
                    ' k-th reported solution. For example, selecting solutions 1 and 3 with 4 and
                    ' 6 classes gives _skipList 0, 4, 10, _maxClasses 10, _ReportIDs 1, 3 and
                    ' "clsf_n_list = 1, 3".
                    _skipList(_numReports + 1) = NumClasses(i) + _skipList(_numReports)
                    _ReportIDs(_numReports) = i + 1
                    _numReports = _numReports + 1
                    If bFirst Then
                        str = str & (i + 1)
                        bFirst = False
                    Else
                        str = str & ", " & (i + 1)
                    End If
                End If
            Next
            ofile.WriteLine(str)
            ofile.Flush()
            ofile.Close()
        End If
    End Sub

    ''' <summary>
    ''' A model file tells how to handle certain data types.
    ''' The location type allows the original number to be reported but provides
    ''' some smoothing effect.
    ''' </summary>
    ''' <remarks>Attr types need to be binned
    ''' We assume 5 categories for real data.  We need the user to tell us if data
    ''' is integer, If so, we can get the range from the user, or get a default
    ''' from entire range.  If not, we need to bin it.
    ''' A nasty problem with binning is that all points need to tbe in the database.
    ''' I guess we want to allow user to bin real data and change error allowances.</remarks>
    Private Sub WriteModel(ByRef fn As String)
        Dim i As Integer, j As Integer
        Dim modAlloc(8) As Integer
        Dim bufSize As Integer = 1

        Array.Clear(modAlloc, 0, 8)

        ' Only non-default model types are counted. Index _attrCount holds DefaultModel (0), which
        ' only touches modAlloc(0), outside the range that is written. bufSize is one line per
        ' model type in use plus the final default line.
        For i = 0 To _attrCount
            If mType(i) <> _defaultModel Then
                modAlloc(mType(i)) += 1
            End If
        Next

        For i = ModelType.Ignore To ModelType.Single_normal_cn
            If modAlloc(i) > 0 Then
                bufSize += 1
            End If
        Next

        If System.IO.File.Exists(fn) Then System.IO.File.Delete(fn)

        If Not System.IO.File.Exists(fn) Then
            Dim ofile As System.IO.StreamWriter = System.IO.File.CreateText(fn)

            ' Attributes whose model equals _defaultModel are not listed and fall under the
            ' default line. For example, attributes 0 and 2 multinomial, attribute 1
            ' single_normal_cm, and the rest single_normal_cn give "model_index 0 3",
            ' "single_multinomial 0 2", "single_normal_cm 1" and "single_normal_cn default".
            ofile.WriteLine("model_index 0 " & bufSize)
            For i = ModelType.Ignore To ModelType.Single_normal_cn
                If modAlloc(i) > 0 Then
                    ofile.Write(modelStrings(i) & " ")
                    For j = 0 To _attrCount
                        If mType(j) = i Then
                            ofile.Write(j & " ")
                        End If
                    Next
                    ofile.WriteLine()
                End If
            Next
            ofile.WriteLine(modelStrings(_defaultModel) & " default")
            ofile.Flush()
            ofile.Close()
        End If
    End Sub

    ''' <summary>
    ''' This creates a special file giving more information about data types.
    ''' I essentially dropped real_location_dt and real_scale_dt and 
    ''' 
    ''' Some parameters are giving me trouble.  Do I need to include
    ''' num_parameters variable in the driver?
    ''' </summary>
    ''' <param name="fn">Name of file</param>
    ''' <remarks></remarks>
    Public Sub WriteHD2File(ByRef fn As String)

        Dim i As Long
        ' this is a limit we could expand later.
        If System.IO.File.Exists(fn) Then
            System.IO.File.Delete(fn)
        End If

        numParams = 0

        If Not System.IO.File.Exists(fn) Then
            Dim ofile As System.IO.StreamWriter = System.IO.File.CreateText(fn)

            ofile.WriteLine("num_db2_format_defs 2")
            ofile.WriteLine("number_of_attributes " & _attrCount)
            ofile.WriteLine("separator_char  ','")
            For i = 0 To _attrCount - 1
                ' integers are treated as discrete or inferred in read routines

                Select Case dType(i)
                    Case DataType.Ignore
                        ofile.WriteLine(i & " dummy nil """ & attrNames(i) & """")

                    Case DataType.Discrete
                        ' Need a newer version of DLL
                        ofile.WriteLine(i & " discrete nominal """ & attrNames(i) & _
                                        """ range " & CInt(dRange(i)))
                        ' The parameter count adds range - 1 for each discrete attribute and 2 for
                        ' each real or location one. For example, one discrete attribute with 4
                        ' values plus two reals gives 3 + 2 + 2 = 7.
                        numParams += CInt(dRange(i)) - 1
                    Case DataType.Location
                        'format of location is location_params = mu, err.
                        ' should add an enum for location, and for a location scale
                        ofile.WriteLine(i & " real location """ & attrNames(i) & _
                                        """ error " & dError(i))
                        numParams += 2
                    Case DataType.Real
                        'format of real type is scalar_params = mu, sigma^2, err
                        ofile.WriteLine(i & " real scalar """ & attrNames(i) & """ zero_point " _
                                        & dZero(i) & " rel_error " & dError(i))
                        numParams += 2
                End Select
            Next
            ofile.Flush()
            ofile.Close()
        End If
    End Sub

    ''' <summary>
    ''' Description of db2 file is given in appendix of "A Bayesian method for 
    ''' Unsupervised Learning by P. Hanson, W. Taylor, G. Stutz, and J. Stefanik, 2003.
    ''' The idea is to convert every variable to a string in "type 2" format.
    ''' Numeric text conversion is trivial.
    ''' Discrete variables need to start with digit, so we use v1, v2... v9, 10... rather than numerals.
    ''' </summary>
    ''' <param name="fn">The file to which to write.</param>
    ''' <remarks>If we want to specify a user-created range name that defines the data range, then
    ''' it should be inserted here.</remarks>
    Public Function WriteDB2File(ByRef fn As String) As Boolean
        Dim row As Long, col As Long
        Dim tmpConVal, tmpDisVal As Object
        Dim tmpConv() As Boolean
        Dim num As Double
        Dim rslt As Boolean = False

        ReDim flagMissing(_attrCount)

        ReDim tmpConv(_attrCount)

        ReDim dictionary(_attrCount)

        Dim dummy As IList = New List(Of String)
        Dim ofile As System.IO.StreamWriter = Nothing

        Try
            If System.IO.File.Exists(fn) Then System.IO.File.Delete(fn)

            If Not System.IO.File.Exists(fn) Then
                ofile = System.IO.File.CreateText(fn)
                Array.Clear(tmpConv, 0, _attrCount)

                Array.Clear(flagMissing, 0, _attrCount)

                For row = 0 To _rowCount - 1

                    For col = 0 To _attrCount - 1 ' do not pass _colIdx

                        tmpDisVal = _dataRng.Cells(_dRowIdx + row + 1, _dColIdx + col + 1).Value

                        ' A column is tested as numeric only while it has no dictionary. After the
                        ' first text cell makes it discrete, later numbers fall through to the
                        ' text branch and are stored as strings.
                        If dictionary(col) Is Nothing And (TypeOf tmpDisVal Is Decimal Or TypeOf tmpDisVal Is Double Or TypeOf tmpDisVal Is Single) Then
                            ' The value is integral when rounding leaves it unchanged. Integral
                            ' values raise dRange to the largest value seen, but only while the
                            ' column has shown no fractional value.
                            If CInt(tmpDisVal) = CDbl(tmpDisVal) Then
                                ofile.Write(tmpDisVal & " ")
                                If Not tmpConv(col) Then
                                    If tmpDisVal > dRange(col) Then
                                        dRange(col) = CDbl(tmpDisVal)
                                    End If

                                End If
                            Else
                                ofile.Write(tmpDisVal & " ")
                                tmpConv(col) = True
                                If CInt(tmpDisVal) > CDbl(tmpDisVal) Then
                                    num = CInt(tmpDisVal) - CDbl(tmpDisVal)
                                Else
                                    num = CDbl(tmpDisVal) - CInt(tmpDisVal)
                                End If
                                ' For a fractional value, dRange keeps the smallest half-distance
                                ' to the nearest integer. For example, 2.3 gives |2 - 2.3| / 2 =
                                ' 0.15.
                                num /= 2
                                If (dRange(col) = 0.0) Or dRange(col) > num Then dRange(col) = num
                            End If
                        ElseIf tmpDisVal Is Nothing Then
                            ofile.Write("? ")
                            flagMissing(col) = True
                        Else
                            ofile.Write(tmpDisVal & " ")
                            tmpDisVal = tmpDisVal.ToString
                            If dictionary(col) Is Nothing Then
                                ' On the first text cell, the dictionary is back-filled with the
                                ' string form of every earlier cell in the column, so numbers seen
                                ' before become categories too. dRange then holds the number of
                                ' distinct strings.
                                dictionary(col) = New List(Of String)
                                dictionary(col).Add(tmpDisVal)
                                For r As Long = 0 To row
                                    tmpConVal = _dataRng.Cells(_dRowIdx + r + 1, _dColIdx + col + 1).Value
                                    If tmpConVal IsNot Nothing AndAlso Not dictionary(col).Contains(tmpConVal.ToString) Then dictionary(col).Add(tmpConVal.ToString)
                                Next
                            End If
                            If Not dictionary(col).Contains(tmpDisVal) Then
                                dictionary(col).Add(tmpDisVal)
                            End If
                            ' This keeps the dictionary (if new) updated and the possible values range updated.
                            dRange(col) = dictionary(col).Count
                        End If
                    Next
                    ofile.WriteLine()
                Next
                ofile.Flush()
                ofile.Close()
                rslt = True
            End If
        Catch e As Exception
            Trace.WriteLine(e.Message)
            If ofile IsNot Nothing Then ofile.Close()
        End Try
        ' Assign data type to every variable here
        For col = 0 To _attrCount - 1
            ' Column types are decided only here, after all rows are read. A column with no text
            ' is Real and uses the missing-value model if any cell was empty. A column with any
            ' text is Discrete and multinomial. This block also runs when writing failed, in which
            ' case the result is False.
            If dictionary(col) Is Nothing Then ' If it has no dictionary, it is Real or Location
                dType(col) = DataType.Real
                If flagMissing(col) Then
                    mType(col) = ModelType.Single_normal_cm
                Else : mType(col) = ModelType.Single_normal_cn
                End If
            Else ' if it has a dictionary, it is a Discrete
                dType(col) = DataType.Discrete
                mType(col) = ModelType.Single_multinomial
            End If
        Next

        Return rslt

    End Function

    Private Sub WriteDictionary(ByVal i As Integer)
        Dim dtmp As Object
        For r As Integer = 0 To _rowCount - 1
            dtmp = _dataRng.Cells(_dRowIdx + r + 1, _dColIdx + i + 1).Value
            ' A blank cell is missing data, not a level.
            If dtmp Is Nothing Then Continue For
            ' Should this sequence be sorted or should it follow 
            ' the data order.
            If dictionary(i) Is Nothing Then
                dictionary(i) = New List(Of String)
                dictionary(i).Add(dtmp.ToString)
            ElseIf Not dictionary(i).Contains(dtmp.ToString) Then
                dictionary(i).Add(dtmp.ToString)
            End If
        Next
    End Sub

    Sub New()
        tmpFiles = New System.CodeDom.Compiler.TempFileCollection
        ' Registered files are deleted, not kept, when the collection deletes them.
        tmpFiles.KeepFiles = False
    End Sub


End Class
