' Handles the add-in's Excel command-bar buttons, each passing the Excel application object to a
' separate analysis class (PricingAnalysis, ResourceAllocation, Cluster or LatentClass). Every
' analysis handler except the latent class one first lets TryTutorial take over. Each one saves
' the thread culture, switches to en-US for the work and restores the saved culture in Finally.
' All but the resource-allocation and cluster template handlers call CheckExcelInEditMode with the
' button's Tag before working. The latent class handler chains a search, a results-selection
' dialog, reporting and prediction, then writes one worksheet per report into a new workbook,
' while the about and purchase buttons open the same license dialog.
Imports Extensibility
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel
Imports System.Threading
Imports System.Globalization

Partial Public Class Connect
    Implements IDTExtensibility2

    ''' <summary>
    ''' Here the edit-mode check runs before the culture switch, and the user's original culture is
    ''' passed to CreateTemplate. This is the only handler that shows the exception message in a
    ''' message box, and it does not reset ScreenUpdating or Calculation.
    ''' </summary>
    Private Sub priceTmplCommandBarButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles priceTmplCommandBarButton.Click
        Trace.WriteLine("    Handling Pricing Template")
        Trace.Flush()
        ' When TryTutorial returns True the handler ends before any culture change, so nothing
        ' needs restoring.
        If TryTutorial("price") Then Exit Sub

        Dim PRICE As PricingAnalysis = New PricingAnalysis
        Dim thrd As Thread = Thread.CurrentThread
        ' The culture is captured before Try so Finally can put it back after success, Exit Sub or
        ' an exception.
        Dim saveCulture As CultureInfo = thrd.CurrentCulture
        Try
            ' Exit Sub inside Try still runs Finally, so the culture is restored on this path too.
            If Not CheckExcelInEditMode(Ctrl.Tag) Then Exit Sub
            ' While the template is built, culture-sensitive formatting and parsing use en-US
            ' conventions, for example "." as the decimal separator.
            thrd.CurrentCulture = New CultureInfo("en-US")
            ' Passing saveCulture lets the template code still see the user's own culture even
            ' though the thread is now en-US.
            PRICE.CreateTemplate(applicationObject, saveCulture)
        Catch ex As Exception
            Trace.WriteLine("    Exception in Connect::BASSTmplCommandBarButton_Click:")
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
            MsgBox(ex.Message)
        Finally
            thrd.CurrentCulture = saveCulture
        End Try
    End Sub

    'end the PRICING analysis handler
    Private Sub RARunCommandBarButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles RARunCommandBarButton.Click
        ' Here the culture is switched before the edit-mode check, the reverse of the pricing
        ' handler; Finally restores it either way.
        If TryTutorial("ra") Then Exit Sub
        Dim thrd As Thread = Thread.CurrentThread
        Dim saveCulture As CultureInfo = thrd.CurrentCulture
        Try
            Trace.WriteLine("    Handling Resource Allocation Run Analysis")
            Trace.Flush()
            thrd.CurrentCulture = New CultureInfo("en-US")
            If Not CheckExcelInEditMode(Ctrl.Tag) Then Exit Sub
            Dim RA As ResourceAllocation = New ResourceAllocation
            ' bDemo is handed through unchanged, so the analysis sees the same demo flag as the
            ' calibration and cluster run handlers.
            RA.RunAnalysis(applicationObject, bDemo)
        Catch ex As Exception
            Trace.WriteLine("    Exception in Connect::RARunCommandBarButton_Click:")
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
            ' On failure Excel is put back to screen updating on and automatic calculation, so it
            ' is not left in whatever state the analysis reached.
            applicationObject.ScreenUpdating = True
            applicationObject.Calculation = XlCalculation.xlCalculationAutomatic
        Finally
            thrd.CurrentCulture = saveCulture
        End Try
    End Sub

    ''' <summary>
    ''' No edit-mode check is made before creating the resource allocation template.
    ''' </summary>
    Private Sub RATmplCommandBarButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles RATmplCommandBarButton.Click
        If TryTutorial("ra") Then Exit Sub
        Dim thrd As Thread = Thread.CurrentThread
        Dim saveCulture As CultureInfo = thrd.CurrentCulture
        Try
            Trace.WriteLine("    Handling Resource Allocation Create Template")
            Trace.Flush()
            thrd.CurrentCulture = New CultureInfo("en-US")
            Dim RA As ResourceAllocation = New ResourceAllocation
            RA.CreateTemplate(applicationObject)
        Catch ex As Exception
            Trace.WriteLine("    Exception in Connect::RATmplCommandBarButton_Click:")
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
            applicationObject.ScreenUpdating = True
            applicationObject.Calculation = XlCalculation.xlCalculationAutomatic
        Finally
            thrd.CurrentCulture = saveCulture
        End Try
    End Sub

    ''' <summary>
    ''' Same shape as the run handler, but calls RunCalibration instead of RunAnalysis.
    ''' </summary>
    Private Sub RACalibrateCommandBarButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles RACalibrateCommandBarButton.Click
        If TryTutorial("ra") Then Exit Sub
        Dim thrd As Thread = Thread.CurrentThread
        Dim saveCulture As CultureInfo = thrd.CurrentCulture
        Try
            Trace.WriteLine("    Handling Resource Allocation Calibration")
            Trace.Flush()
            thrd.CurrentCulture = New CultureInfo("en-US")
            If Not CheckExcelInEditMode(Ctrl.Tag) Then Exit Sub
            Dim RA As ResourceAllocation = New ResourceAllocation
            RA.RunCalibration(applicationObject, bDemo)
        Catch ex As Exception
            Trace.WriteLine("    Exception in Connect::RACalibrateCommandBarButton_Click:")
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
            applicationObject.ScreenUpdating = True
            applicationObject.Calculation = XlCalculation.xlCalculationAutomatic
        Finally
            thrd.CurrentCulture = saveCulture
        End Try
    End Sub

    ''' <summary>
    ''' The Catch here only traces, so a failure is not shown to the user and Excel's ScreenUpdating
    ''' and Calculation are not reset.
    ''' </summary>
    Private Sub clustTmplCommandBarButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles clustTmplCommandBarButton.Click
        Trace.WriteLine("    Handling Cluster Template")
        Trace.Flush()
        If TryTutorial("clust") Then Exit Sub

        Dim clus As Cluster = New Cluster
        Dim thrd As Thread = Thread.CurrentThread
        Dim saveCulture As CultureInfo = thrd.CurrentCulture
        Try
            thrd.CurrentCulture = New CultureInfo("en-US")
            clus.CreateTemplate(applicationObject)
        Catch ex As Exception
            Trace.WriteLine("    Exception in Connect::clustTmplCommandBarButton_Click:")
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
        Finally
            thrd.CurrentCulture = saveCulture
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the other analysis handlers, there is no TryTutorial step here.
    ''' </summary>
    Private Sub clustLatentCommandBarButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles clustLatentCommandBarButton.Click
        Dim thrd As Thread = Thread.CurrentThread
        Dim saveCulture As CultureInfo = thrd.CurrentCulture
        Try
            Trace.WriteLine("    Handling Latent Class")
            Trace.Flush()
            thrd.CurrentCulture = New CultureInfo("en-US")

            If Not CheckExcelInEditMode(Ctrl.Tag) Then Exit Sub

            Dim LC As LatentClass = New LatentClass
            ' LC needs ClassId and the application object set before run_search is called.
            LC.ClassId = ClassId
            LC.xlApp = applicationObject

            'LC dialog with results selection
            If LC.run_search() Then
                Trace.WriteLine("        ... search completed")
                Trace.Flush()
                ' Using disposes the form whether the user accepts, cancels or an exception is
                ' thrown.
                Using frm As frmLatentChooseResults = New frmLatentChooseResults
                ' The form is bound to LC before Init, so Init works against this search's
                ' results.
                frm.brains = LC
                frm.Init()
                ' Cancelling the dialog writes nothing; only OK goes on to reporting.
                If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Trace.WriteLine("        Handling Latent Class Results")
                    Trace.Flush()

                    ' The user's choice is written into LC's ReportSelection using LC.NumClasses,
                    ' and only then are run_report and run_predict called, in that order.
                    frm.DumpSelection(LC.ReportSelection, LC.NumClasses)
                    Trace.WriteLine("        LC search results dumped")
                    Trace.Flush()

                    LC.run_report()
                    Trace.WriteLine("        LC results completed")
                    Trace.Flush()

                    LC.run_predict()
                    'Now fill out the results workbook
                    'create a new workbook
                    Trace.WriteLine("        Adding results wb")
                    Trace.Flush()

                    Dim wbOut = applicationObject.Workbooks.Add
                    Dim I As Integer = wbOut.Sheets.Count - 1
                    While I >= 0
                        Try
                            wbOut.Sheets(I).Delete()
                        Catch ex As Exception
                            Exit While
                        End Try
                        I = I - 1
                    End While

                    ' wks starts as Nothing, so the first report reuses Sheets(1) and each later
                    ' report adds a sheet after the previous one, keeping report order.
                    Dim wks As Object

                    Trace.WriteLine("        Extraneous sheets removed")
                    Trace.Flush()
                    ' Alerts stay off while sheets are written; they are switched back on after
                    ' the loop, or in Catch if something throws.
                    applicationObject.DisplayAlerts = False

                    Trace.WriteLine("        Iterating through resultsets")
                    Trace.Flush()
                    For I = 0 To LC.GetNumReports - 1
                        Trace.WriteLine("        ... report " & I)
                        Trace.Flush()
                        ' iLoc is reset to 2 for each sheet and moves by 2 after each block this
                        ' method advances. Without discriminant analysis, the sizes go to 2,
                        ' averages to 4, membership to 6 and the seed line to 8, counting only
                        ' what this method adds.
                        Dim iLoc As Integer = 2
                        ' FillSolutionVars(I) and setting LC.wbOut must come before the table
                        ' methods for report I.
                        LC.FillSolutionVars(I)
                        LC.wbOut = wbOut
                        If wks Is Nothing Then
                            wks = wbOut.Sheets(1)
                        Else
                            wks = wbOut.Sheets.Add(, wks)
                        End If
                        ' Each sheet is named from the report's ID, for example "Result " followed
                        ' by _ReportIDs(I).
                        wks.Name = "Result " & LC._ReportIDs(I)
                        LC.CreateSegmentSizes(wks, iLoc, I)
                        iLoc = iLoc + 2
                        LC.CreateSegmentAverages(wks, iLoc, I)
                        iLoc = iLoc + 2

                        ' AndAlso asks CanRunDisc(I) only when bDiscrim is True. The same
                        ' condition gates the tables below, so discriminant tables only appear
                        ' for reports where RunDiscriminant ran.
                        If LC.bDiscrim AndAlso LC.CanRunDisc(I) Then
                            Trace.WriteLine("        ... Running DA")
                            Trace.Flush()

                            ' The status bar shows progress during the discriminant run and its
                            ' parsing, and is cleared after the whole block.
                            applicationObject.StatusBar = "Running Discriminant Analysis"
                            LC.RunDiscriminant(I)

                            Trace.WriteLine("        ... Completed DA")
                            Trace.Flush()

                            applicationObject.StatusBar = "Parsing Discriminant Analysis"
                            ' Order matters: RunDiscriminant fills the results that
                            ' FillSolutionAveragesDisc reads, and only then is the table written.
                            LC.FillSolutionAveragesDisc(I)

                            wks.Activate()
                            LC.CreateSegmentAveragesDisc(wks, iLoc, I)
                            iLoc = iLoc + 2
                        End If

                        LC.CreateSegmentMembership(wks, iLoc, I)
                        iLoc = iLoc + 2
                        If LC.bDiscrim AndAlso LC.CanRunDisc(I) Then
                            ' These four discriminant tables all receive the same iLoc, because
                            ' this method does not advance it between them.
                            LC.CreateDiscSig(wks, iLoc, I)
                            LC.CreateDiscConfusion(wks, iLoc, I)
                            LC.CreateDiscFunc(wks, iLoc, I)
                            LC.CreateClassifyTables(wks, iLoc)
                        End If
                        LC.CreateSeedLine(wks, iLoc)
                    Next
                    applicationObject.DisplayAlerts = True
                End If
                End Using
            End If
            applicationObject.StatusBar = ""

        Catch ex As Exception
            ' The error path clears the status bar and turns alerts, screen updating and automatic
            ' calculation back on, covering anything changed before the failure.
            With applicationObject
                .StatusBar = ""
                .DisplayAlerts = True
            End With
            Trace.WriteLine("    Exception in Connect::RACalibrateCommandBarButton_Click:")
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
            applicationObject.ScreenUpdating = True
            applicationObject.Calculation = XlCalculation.xlCalculationAutomatic
        Finally
            thrd.CurrentCulture = saveCulture
        End Try
    End Sub

    ''' <summary>
    ''' ClassId is given to the Cluster before RunAnalysis, and bDemo is passed through.
    ''' </summary>
    Private Sub clustRunCommandBarButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles clustRunCommandBarButton.Click
        If TryTutorial("clust") Then Exit Sub

        Dim thrd As Thread = Thread.CurrentThread
        Dim saveCulture As CultureInfo = thrd.CurrentCulture
        Dim clus As Cluster = New Cluster
        Try
            thrd.CurrentCulture = New CultureInfo("en-US")
            If Not CheckExcelInEditMode(Ctrl.Tag) Then Exit Sub
            clus.ClassId = ClassId
            clus.RunAnalysis(applicationObject, bDemo)
        Catch ex As Exception
            Trace.WriteLine("    Exception in Connect::clustRunCommandBarButton_Click:")
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
            applicationObject.ScreenUpdating = True
            applicationObject.Calculation = XlCalculation.xlCalculationAutomatic
        Finally
            thrd.CurrentCulture = saveCulture
        End Try
        ' These resets also run after success or a handled exception, but not after Exit Sub
        ' inside Try, which skips code after End Try (only Finally runs).
        applicationObject.ScreenUpdating = True
        applicationObject.Calculation = XlCalculation.xlCalculationAutomatic

    End Sub
    ''' <summary>
    ''' Classification gets only the application object; unlike the cluster run handler, neither
    ''' ClassId nor bDemo is passed.
    ''' </summary>
    Private Sub clustClassifyCommandBarButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles clustClassifyCommandBarButton.Click
        If TryTutorial("clust") Then Exit Sub

        Dim thrd As Thread = Thread.CurrentThread
        Dim saveCulture As CultureInfo = thrd.CurrentCulture
        Dim clus As Cluster = New Cluster
        Try
            thrd.CurrentCulture = New CultureInfo("en-US")
            If Not CheckExcelInEditMode(Ctrl.Tag) Then Exit Sub
            clus.RunClassify(applicationObject)
        Catch ex As Exception
            Trace.WriteLine("    Exception in Connect::clustRunCommandBarButton_Click:")
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
            applicationObject.ScreenUpdating = True
            applicationObject.Calculation = XlCalculation.xlCalculationAutomatic
        Finally
            thrd.CurrentCulture = saveCulture
        End Try
        applicationObject.ScreenUpdating = True
        applicationObject.Calculation = XlCalculation.xlCalculationAutomatic

    End Sub

    ''' <summary>
    ''' The license object is shared with the modal dialog, and ReloadLicense is called after it
    ''' closes so the add-in re-reads license state whatever was done in the dialog.
    ''' </summary>
    Private Sub mexlAboutButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles mexlAboutButton.Click
        Dim frm As frmAboutMEXL = New frmAboutMEXL(lfileLicense)
        frm.ShowDialog()
        lfileLicense.ReloadLicense()
    End Sub

    ''' <summary>
    ''' Opens the same dialog as the about button and reloads the license afterward in the same way.
    ''' </summary>
    Private Sub mexlBuyPurchaseButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles mexlBuyPurchaseButton.Click
        Dim frm As frmAboutMEXL = New frmAboutMEXL(lfileLicense)
        frm.ShowDialog()
        lfileLicense.ReloadLicense()
    End Sub


End Class
