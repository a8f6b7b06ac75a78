' Wires the add-in's command bar buttons for the BASS, CLV, conjoint, GE/McKinsey, multinomial
' logit, positioning and pricing tools to the code that does the work. Most handlers follow one
' sequence. TryTutorial may take the click first. The handler then saves the thread's culture,
' switches to en-US, usually checks CheckExcelInEditMode with the button's Tag, calls an analysis
' object, ConjointLib or RunPositioning with the shared applicationObject (and bDemo for runs),
' and restores the culture in Finally. Failures are written to Trace and then either shown in a
' message box or answered by forcing Excel's screen updating and calculation back on.
#Region "Imports"
Imports System
Imports Extensibility
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports Microsoft.Office.Interop
#End Region

Partial Public Class Connect : Implements Extensibility.IDTExtensibility2

    ''' <summary>
    ''' Estimates BASS parameters from past data. Unlike the BASS run handler, it forwards only
    ''' applicationObject and not bDemo.
    ''' </summary>
    Private Sub BASSRunEstimatedPastDataCommandBarButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles BASSRunEstimatedPastDataCommandBarButton.Click
        Trace.WriteLine("    Handling BASS Estimate Parameters from Past Data")
        Trace.Flush()
        ' A True result means the tutorial took over this click, so nothing else happens and the
        ' culture is never changed.
        If Me.TryTutorial("bass") Then
            Exit Sub
        End If
        Dim basobj As BassAnalysis = New BassAnalysis()
        ' The original culture is captured before Try so the Finally can restore it. The Finally
        ' also runs when the edit-mode check exits inside the Try, so every path out of the Try
        ' puts the user's culture back.
        Dim thread As Threading.Thread = Threading.Thread.CurrentThread
        Dim cultureinfo As System.Globalization.CultureInfo = thread.CurrentCulture
        Try
            ' Any number or date text formatted or parsed during the call follows en-US
            ' conventions, whatever the user's regional settings are.
            thread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
            ' The button's Tag is the only argument. A False result stops the handler before any
            ' workbook work starts.
            If Not (Me.CheckExcelInEditMode(Ctrl.Tag)) Then
                Exit Sub
            End If
            basobj.RunEstimatedPastData(applicationObject)
        Catch ex As Exception
            ' The full exception text, stack included, goes to the trace; the user sees only the
            ' message. Nothing is rethrown, so the exception stops here and does not reach Excel's
            ' event dispatch.
            Trace.WriteLine("    Exception in Connect::BASSRunEstimatedPastDataCommandBarButton_Click:")
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
            MsgBox(ex.Message)
        Finally
            ' Runs on normal completion, on early exit and after a caught exception alike.
            thread.CurrentCulture = cultureinfo
        End Try
    End Sub

    ''' <summary>
    ''' Runs the BASS analysis. The same tutorial key "bass" as the estimate button means both
    ''' buttons share one tutorial gate.
    ''' </summary>
    Private Sub BASSRunAnalysisCommandBarButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles BASSRunAnalysisCommandBarButton.Click
        Trace.WriteLine("    Handling BASS Run Analysis")
        Trace.Flush()
        If Me.TryTutorial("bass") Then
            Exit Sub
        End If
        Dim basobj As BassAnalysis = New BassAnalysis()
        Dim thread As Threading.Thread = Threading.Thread.CurrentThread
        Dim cultureinfo As System.Globalization.CultureInfo = thread.CurrentCulture
        Try
            thread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
            If Not (Me.CheckExcelInEditMode(Ctrl.Tag)) Then
                Exit Sub
            End If
            ' bDemo is forwarded so the analysis can act on the add-in's demo flag.
            basobj.RunAnalysis(applicationObject, Me.bDemo)
        Catch ex As Exception
            Trace.WriteLine("    Exception in Connect::BASSRunAnalysisCommandBarButton_Click:")
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
            MsgBox(ex.Message)
        Finally
            thread.CurrentCulture = cultureinfo
        End Try
    End Sub

    ''' <summary>
    ''' Runs the CLV analysis, following the same sequence as the BASS handlers under the "clv"
    ''' tutorial key.
    ''' </summary>
    Private Sub CLVRunCommandBarButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles CLVRunCommandBarButton.Click
        Trace.WriteLine("    Handling CLV Analysis")
        Trace.Flush()
        If Me.TryTutorial("clv") Then
            Exit Sub
        End If
        Dim clvobj As CLVAnalysis = New CLVAnalysis()
        Dim thread As Threading.Thread = Threading.Thread.CurrentThread
        Dim cultureinfo As System.Globalization.CultureInfo = thread.CurrentCulture
        Try
            thread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
            If Not (Me.CheckExcelInEditMode(Ctrl.Tag)) Then
                Exit Sub
            End If
            clvobj.RunAnalysis(applicationObject, Me.bDemo)
        Catch ex As Exception
            Trace.WriteLine("    Exception in Connect::CLVRunCommandBarButton_Click:")
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
            MsgBox(ex.Message)
        Finally
            thread.CurrentCulture = cultureinfo
        End Try
    End Sub

    ''' <summary>
    ''' Builds the CLV template. It skips CheckExcelInEditMode and calls CreateTemplate as soon as
    ''' the culture is switched.
    ''' </summary>
    Private Sub CLVTmplCommandBarButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles CLVTmplCommandBarButton.Click
        Trace.WriteLine("    Handling CLV Template")
        Trace.Flush()
        If Me.TryTutorial("clv") Then
            Exit Sub
        End If
        Dim clvobj As CLVAnalysis = New CLVAnalysis()
        Dim thread As Threading.Thread = Threading.Thread.CurrentThread
        Dim cultureinfo As System.Globalization.CultureInfo = thread.CurrentCulture
        Try
            thread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
            clvobj.CreateTemplate(applicationObject)
        Catch ex As Exception
            Trace.WriteLine("    Exception in Connect::CLVTmplCommandBarButton_Click:")
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
            MsgBox(ex.Message)
        Finally
            thread.CurrentCulture = cultureinfo
        End Try
    End Sub

    ''' <summary>
    ''' Creates the conjoint study design template through the static ConjointLib utility, with no
    ''' edit-mode check. Numbered trace checkpoints bracket each step.
    ''' </summary>
    Private Sub conjStudyDesignTmplButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles conjStudyDesignTmplButton.Click
        Trace.WriteLine("Conjoint Study Design Template")
        Trace.Flush()
        If Me.TryTutorial("conj") Then
            Exit Sub
        End If
        ' Each checkpoint is flushed at once, so the last code in the trace shows how far the
        ' handler got before any failure.
        Trace.WriteLine("CSDT00100")
        Trace.Flush()
        Dim thread As Threading.Thread = Threading.Thread.CurrentThread
        Trace.WriteLine("CSDT00110")
        Trace.Flush()
        Dim cultureinfo As System.Globalization.CultureInfo = thread.CurrentCulture
        Trace.WriteLine("CSDT00120")
        Trace.Flush()
        Try
            Trace.WriteLine("    Handling Conjoint click")
            Trace.Flush()
            thread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
            Trace.WriteLine("CSDT00130")
            Trace.Flush()

            ConjointLib.ConjointUtility.CreateStudyDesignTemplate(applicationObject)
            Trace.WriteLine("CSDT00140")
            Trace.Flush()

        Catch ex As Exception
            ' Unlike the non-conjoint handlers, no message box is shown. Whatever state the failed
            ' call left Excel in, screen updating is forced on and calculation is set back to
            ' automatic.
            Trace.WriteLine("    Exception in Connect::conjStudyDesignTmplButton_Click:")
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
            applicationObject.ScreenUpdating = True
            applicationObject.Calculation = Excel.XlCalculation.xlCalculationAutomatic
        Finally
            Trace.WriteLine("CSDT00150")
            Trace.Flush()

            ' The checkpoints on either side of this line show whether the culture restore itself
            ' completed.
            thread.CurrentCulture = cultureinfo
            Trace.WriteLine("CSDT00160")
            Trace.Flush()

        End Try
    End Sub

    ''' <summary>
    ''' Creates the conjoint data collection template. Unlike the study design template, it passes
    ''' through the edit-mode check first and writes no trace line before the tutorial gate.
    ''' </summary>
    Private Sub conjDataCollectTmplButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles conjDataCollectTmplButton.Click
        If Me.TryTutorial("conj") Then
            Exit Sub
        End If
        Dim thread As Threading.Thread = Threading.Thread.CurrentThread
        Dim cultureinfo As System.Globalization.CultureInfo = thread.CurrentCulture
        Try
            Trace.WriteLine("    Handling Conjoint click")
            Trace.Flush()
            thread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
            If Not (Me.CheckExcelInEditMode(Ctrl.Tag)) Then
                Exit Sub
            End If
            ' Reached only when the tutorial gate and the edit-mode check both let the click
            ' through.
            ConjointLib.ConjointUtility.CreateDataCollectionTemplate(applicationObject)
        Catch ex As Exception
            Trace.WriteLine("    Exception in Connect::conjDataCollectTmplButton_Click:")
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
            applicationObject.ScreenUpdating = True
            applicationObject.Calculation = Excel.XlCalculation.xlCalculationAutomatic
        Finally
            thread.CurrentCulture = cultureinfo
        End Try
    End Sub

    ''' <summary>
    ''' Estimates conjoint preference part-worths and forwards bDemo. Errors are handled the
    ''' conjoint way, by resetting Excel state instead of showing a message box.
    ''' </summary>
    Private Sub conjEstPrefPartWorthsButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles conjEstPrefPartWorthsButton.Click
        Trace.WriteLine("MEXL: conjoint EPPWB_C00100")
        Trace.Flush()
        If Me.TryTutorial("conj") Then
            Exit Sub
        End If
        Dim thread As Threading.Thread = Threading.Thread.CurrentThread
        Dim cultureinfo As System.Globalization.CultureInfo = thread.CurrentCulture
        Try
            Trace.WriteLine("    Handling Conjoint click")
            Trace.Flush()
            thread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
            If Not (Me.CheckExcelInEditMode(Ctrl.Tag)) Then
                Exit Sub
            End If
            ConjointLib.ConjointUtility.EstPrefPartWorths(applicationObject, Me.bDemo)
        Catch ex As Exception
            Trace.WriteLine("    Exception in Connect::conjEstPrefPartWorthsButton_Click:")
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
            applicationObject.ScreenUpdating = True
            applicationObject.Calculation = Excel.XlCalculation.xlCalculationAutomatic
        Finally
            thread.CurrentCulture = cultureinfo
        End Try
    End Sub

    ''' <summary>
    ''' Generates the conjoint analysis template after the edit-mode check, with the same conjoint
    ''' error handling.
    ''' </summary>
    Private Sub conjGenAnalysisTmplButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles conjGenAnalysisTmplButton.Click
        If Me.TryTutorial("conj") Then
            Exit Sub
        End If
        Dim thread As Threading.Thread = Threading.Thread.CurrentThread
        Dim cultureinfo As System.Globalization.CultureInfo = thread.CurrentCulture
        Try
            Trace.WriteLine("    Handling Conjoint click")
            Trace.Flush()
            thread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
            If Not (Me.CheckExcelInEditMode(Ctrl.Tag)) Then
                Exit Sub
            End If
            ConjointLib.ConjointUtility.GenAnalysisTemplate(applicationObject)
        Catch ex As Exception
            Trace.WriteLine("    Exception in Connect::conjGetAnalysisTmplButton_Click:")
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
            applicationObject.ScreenUpdating = True
            applicationObject.Calculation = Excel.XlCalculation.xlCalculationAutomatic
        Finally
            thread.CurrentCulture = cultureinfo
        End Try
    End Sub

    ''' <summary>
    ''' Runs the conjoint analysis with bDemo. Flushed checkpoints mark each step, including the
    ''' tutorial gate, the culture switch, the edit-mode check and the restore.
    ''' </summary>
    Private Sub conjRunAnalysisButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles conjRunAnalysisButton.Click
        Trace.WriteLine("CORA00100")
        Trace.Flush()
        If Me.TryTutorial("conj") Then
            Exit Sub
        End If
        Trace.WriteLine("CORA00110")
        Trace.Flush()
        Dim thread As Threading.Thread = Threading.Thread.CurrentThread
        Trace.WriteLine("CORA00120")
        Trace.Flush()
        Dim cultureinfo As System.Globalization.CultureInfo = thread.CurrentCulture
        Trace.WriteLine("CORA00130")
        Trace.Flush()
        Try
            Trace.WriteLine("CORA00140    Handling Conjoint click")
            Trace.Flush()
            thread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
            Trace.WriteLine("CORA00150")
            Trace.Flush()
            ' If this exits, the Finally checkpoints are still written but the one after End Try
            ' is not.
            If Not (Me.CheckExcelInEditMode(Ctrl.Tag)) Then
                Exit Sub
            End If
            Trace.WriteLine("CORA00160")
            Trace.Flush()
            ' Only checkpoints written before this call appear if it throws. The Catch and Finally
            ' output then follows them.
            ConjointLib.ConjointUtility.RunAnalysis(applicationObject, Me.bDemo)
        Catch ex As Exception
            Trace.WriteLine("    Exception in Connect::conjRunAnalysisButton_Click:")
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
            applicationObject.ScreenUpdating = True
            applicationObject.Calculation = Excel.XlCalculation.xlCalculationAutomatic
        Finally
            Trace.WriteLine("CORA00170")
            Trace.Flush()
            thread.CurrentCulture = cultureinfo
            Trace.WriteLine("CORA00180")
            Trace.Flush()
        End Try
        ' Written after normal completion or after a caught exception, never after the edit-mode
        ' check exits early.
        Trace.WriteLine("CORA00190")
        Trace.Flush()
    End Sub

    ''' <summary>
    ''' Runs the GE/McKinsey matrix analysis under the "ge" tutorial key, with message-box error
    ''' reporting.
    ''' </summary>
    Private Sub GERunCommandBarButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles GERunCommandBarButton.Click
        Trace.WriteLine("    Handling GE/McKinsey Matrix Analysis")
        Trace.Flush()
        If Me.TryTutorial("ge") Then
            Exit Sub
        End If
        Dim geobj As GEAnalysis = New GEAnalysis()
        Dim thread As Threading.Thread = Threading.Thread.CurrentThread
        Dim cultureinfo As System.Globalization.CultureInfo = thread.CurrentCulture
        Try
            thread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
            If Not (Me.CheckExcelInEditMode(Ctrl.Tag)) Then
                Exit Sub
            End If
            geobj.RunAnalysis(applicationObject, Me.bDemo)
        Catch ex As Exception
            Trace.WriteLine("    Exception in Connect::GERunCommandBarButton_Click:")
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
            MsgBox(ex.Message)
        Finally
            thread.CurrentCulture = cultureinfo
        End Try
    End Sub

    ''' <summary>
    ''' Creates the GE/McKinsey template with no edit-mode check. A fresh GEAnalysis instance is
    ''' made per click, just as in the run handler.
    ''' </summary>
    Private Sub GETmplCommandBarButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles GETmplCommandBarButton.Click
        Trace.WriteLine("    Handling GE/McKinsey Matrix Template")
        Trace.Flush()
        If Me.TryTutorial("ge") Then
            Exit Sub
        End If
        Dim geobj As GEAnalysis = New GEAnalysis()
        Dim thread As Threading.Thread = Threading.Thread.CurrentThread
        Dim cultureinfo As System.Globalization.CultureInfo = thread.CurrentCulture
        Try
            thread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
            geobj.CreateTemplate(applicationObject)
        Catch ex As Exception
            Trace.WriteLine("    Exception in Connect::GETmplCommandBarButton_Click:")
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
            MsgBox(ex.Message)
        Finally
            thread.CurrentCulture = cultureinfo
        End Try
    End Sub

    ''' <summary>
    ''' Runs the multinomial logit analysis. This is the only handler shown that passes extra state
    ''' to its analysis object before running it.
    ''' </summary>
    Private Sub MNLRunCommandBarButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles MNLRunCommandBarButton.Click
        Trace.WriteLine("    Handling Multinomial Logit Analysis")
        Trace.Flush()
        If Me.TryTutorial("mnl") Then
            Exit Sub
        End If
        Dim mnlobj As MNLAnalysis = New MNLAnalysis
        ' Copies this add-in's ClassId onto the new MNLAnalysis before the culture switch. The
        ' value is set even if the edit-mode check later stops the run.
        mnlobj.ClassId = ClassId
        Dim thread As Threading.Thread = Threading.Thread.CurrentThread
        Dim cultureinfo As System.Globalization.CultureInfo = thread.CurrentCulture
        Try
            thread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
            If Not (Me.CheckExcelInEditMode(Ctrl.Tag)) Then
                Exit Sub
            End If
            mnlobj.RunAnalysis(applicationObject, Me.bDemo)
        Catch ex As Exception
            Trace.WriteLine("    Exception in Connect::MNLRunCommandBarButton_Click:")
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
            MsgBox(ex.Message)
        Finally
            thread.CurrentCulture = cultureinfo
        End Try
    End Sub

    Private Sub MNLTutorialCommandBarButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles MNLTutorialCommandBarButton.Click
        ' The tutorial is marked outside the Try and before anything else, and there is no
        ' TryTutorial gate here. An exception from MarkTutorial therefore goes unhandled by this
        ' method, and the culture is never touched.
        frmTutorial.MarkTutorial("mnl")
        Dim thread As Threading.Thread = Threading.Thread.CurrentThread
        Dim cultureinfo As System.Globalization.CultureInfo = thread.CurrentCulture
        Try
            Trace.WriteLine("    Handling MNL Tutorial click")
            Trace.Flush()
            thread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
            ' A new Tutorials instance is created for each click to show the MNL tutorial.
            Dim tut As New Tutorials
            tut.ShowMNL()
        Catch ex As Exception
            Trace.WriteLine("    Exception in Connect::MNLTutorialCommandBarButton_Click:")
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
            ' Errors get the conjoint-style reset of screen updating and calculation rather than a
            ' message box.
            applicationObject.ScreenUpdating = True
            applicationObject.Calculation = Excel.XlCalculation.xlCalculationAutomatic
        Finally
            thread.CurrentCulture = cultureinfo
        End Try
    End Sub

    ''' <summary>
    ''' Creates the MNL template. Unlike the run handler, it does not set ClassId on the MNLAnalysis
    ''' it creates.
    ''' </summary>
    Private Sub MNLTmplCommandBarButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles MNLTmplCommandBarButton.Click
        Trace.WriteLine("    Handling Multinomial Logit Template")
        Trace.Flush()
        If Me.TryTutorial("mnl") Then
            Exit Sub
        End If
        Dim mnlobj As MNLAnalysis = New MNLAnalysis
        Dim thread As Threading.Thread = Threading.Thread.CurrentThread
        Dim cultureinfo As System.Globalization.CultureInfo = thread.CurrentCulture
        Try
            thread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
            mnlobj.CreateTemplate(applicationObject)
        Catch ex As Exception
            Trace.WriteLine("    Exception in Connect::MNLTmplCommandBarButton_Click:")
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
            MsgBox(ex.Message)
        Finally
            thread.CurrentCulture = cultureinfo
        End Try
    End Sub

    ''' <summary>
    ''' Runs positioning through RunPositioning in this class, with no separate analysis object. It
    ''' is the only handler shown whose Finally also restores Excel application state.
    ''' </summary>
    Private Sub posRunCommandBarButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles posRunCommandBarButton.Click
        If Me.TryTutorial("pos") Then
            Exit Sub
        End If
        Dim thread As Threading.Thread = Threading.Thread.CurrentThread
        Dim cultureinfo As System.Globalization.CultureInfo = thread.CurrentCulture
        Try
            thread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
            If Not (Me.CheckExcelInEditMode(Ctrl.Tag)) Then
                Exit Sub
            End If
            RunPositioning(Me.bDemo)
        Catch ex As Exception
            Trace.WriteLine("    Exception in Connect::posRunCommandBarButton_Click:")
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
            MsgBox(ex.Message)
        Finally
            ' Because this is in the Finally, it runs on every path out of the Try, including an
            ' early exit from the edit-mode check. It marks the active workbook as changed when
            ' one exists, and turns alerts, screen updating and automatic calculation back on.
            If applicationObject.ActiveWorkbook IsNot Nothing Then applicationObject.ActiveWorkbook.Saved = False
            applicationObject.DisplayAlerts = True
            applicationObject.ScreenUpdating = True
            applicationObject.Calculation = Excel.XlCalculation.xlCalculationAutomatic
            thread.CurrentCulture = cultureinfo
        End Try
    End Sub

    ''' <summary>
    ''' Creates the positioning template. Exceptions are only written to the trace, so a failure
    ''' here shows the user no message and does not reset Excel state.
    ''' </summary>
    Private Sub posTmplCommandBarButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles posTmplCommandBarButton.Click
        Trace.WriteLine("    Handling Positioning Template")
        Trace.Flush()
        If Me.TryTutorial("pos") Then
            Exit Sub
        End If
        Dim posobj As Positioning = New Positioning()
        Dim thread As Threading.Thread = Threading.Thread.CurrentThread
        Dim cultureinfo As System.Globalization.CultureInfo = thread.CurrentCulture
        Try
            thread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
            posobj.CreateTemplate(applicationObject)
        Catch ex As Exception
            Trace.WriteLine("    Exception in Connect::posTmplCommandBarButton_Click:")
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
        Finally
            thread.CurrentCulture = cultureinfo
        End Try
    End Sub

    ''' <summary>
    ''' Runs the pricing analysis with bDemo, using the "price" tutorial key and message-box error
    ''' reporting.
    ''' </summary>
    Private Sub priceRunCommandBarButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles priceRunCommandBarButton.Click
        Trace.WriteLine("    Handling Pricing Run Analysis")
        Trace.Flush()
        If Me.TryTutorial("price") Then
            Exit Sub
        End If
        Dim priceobj As PricingAnalysis = New PricingAnalysis()
        Dim thread As Threading.Thread = Threading.Thread.CurrentThread
        Dim cultureinfo As System.Globalization.CultureInfo = thread.CurrentCulture
        Try
            thread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
            If Not (Me.CheckExcelInEditMode(Ctrl.Tag)) Then
                Exit Sub
            End If
            priceobj.RunAnalysis(applicationObject, Me.bDemo)
        Catch ex As Exception
            Trace.WriteLine("    Exception in Connect::PricingRunAnalysisCommandBarButton_Click:")
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
            MsgBox(ex.Message)
        Finally
            thread.CurrentCulture = cultureinfo
        End Try
    End Sub

End Class
