' Handles the add-in's Excel command-bar buttons for help, the about box, the tutorials and the
' BASS template and analogy commands, and adds two helpers that score rows of the "Positioning
' Chart Data" sheet. Most tutorial handlers record the tutorial with frmTutorial.MarkTutorial,
' switch the thread culture to en-US while the tutorial runs and restore the old culture in
' Finally. The BASS handlers first let TryTutorial divert the user. They then call
' CheckExcelInEditMode, which tests whether Excel accepts a change to Interactive, before handing
' applicationObject to a BassAnalysis. The Dolphin help handler sets the shared helpFile field,
' which the right-menu help handler then reads.
Option Strict Off
Option Explicit On

Imports Extensibility
Imports System.Globalization
Imports System.Threading
Imports System.Windows.Forms

Partial Public Class Connect

    Implements IDTExtensibility2

#Region " Instance Vars "

    'Allow access throughout class:

#End Region

    ''' <summary>
    ''' Returns True when the row named in G3 of "Positioning Chart Data" has the best score in
    ''' column pidx of InnerProducts. It scans every row from 0 to the last index and bails out at
    ''' the first row that beats it. Ties do not disqualify the row. For example, with column values
    ''' [2, 5, 3] and G3 = 2, bestrow is 1, no row exceeds 5, and the result is True.
    ''' </summary>
    Private Function IsPrefered(ByVal pidx As Integer) As Boolean
        Dim bestrow, ii, max As Integer

        ' G3 holds a 1-based row number, so subtracting 1 gives the 0-based first index into
        ' InnerProducts.
        bestrow = applicationObject.ActiveWorkbook.Worksheets("Positioning Chart Data").Cells(3, 7).Value - 1
        ' G6 holds the row count; minus 1 makes max the last index, so the inclusive loop below
        ' visits each row exactly once.
        max = applicationObject.ActiveWorkbook.Sheets("Positioning Chart Data").Cells(6, 7).Value - 1
        ' F6 picks the direction. For "pref-vector" a larger inner product is better. For any
        ' other text a smaller one is better, so the comparison flips.
        If applicationObject.ActiveWorkbook.Sheets("Positioning Chart Data").Cells(6, 6).Value = "pref-vector" Then
            For ii = 0 To max
                If InnerProducts(bestrow, pidx) < InnerProducts(ii, pidx) Then
                    Return False
                End If
            Next
        Else
            For ii = 0 To max
                If InnerProducts(bestrow, pidx) > InnerProducts(ii, pidx) Then
                    Return False
                End If
            Next
        End If
        Return True
    End Function

    ''' <summary>
    ''' Turns column pidx of InnerProducts into the share of the row named in G3, using the same G3,
    ''' G6 and F6 cells as IsPrefered. Because each branch divides the best row's term by the sum
    ''' over all rows, the shares of all rows add up to 1.
    ''' </summary>
    Private Function CalculatePij(ByVal pidx As Integer) As Double
        Dim bestrow, ii, max As Integer
        Dim denom As Double = 0.0
        Dim numer As Double

        numer = InnerProducts(ii, pidx)

        ' Unlike IsPrefered, max here is the row count itself, so the loops run to max - 1 and
        ' cover the same rows.
        max = applicationObject.ActiveWorkbook.Sheets("Positioning Chart Data").Cells(6, 7).Value
        bestrow = applicationObject.ActiveWorkbook.Worksheets("Positioning Chart Data").Cells(3, 7).Value - 1
        ' In "pref-vector" mode the share is a softmax. For example, values [1, 2] with G3 = 2
        ' give e^2 / (e^1 + e^2) ≈ 7.389 / 10.107 ≈ 0.731.
        If applicationObject.ActiveWorkbook.Sheets("Positioning Chart Data").Cells(6, 6).Value = "pref-vector" Then

            For ii = 0 To max - 1
                denom += Math.Exp(InnerProducts(ii, pidx))
            Next
            ' The sum is zero when G6 is 0 or less, because the loop then never runs. Returning 0
            ' avoids a division by zero.
            If (denom = 0) Then
                Return 0.0
            End If

            Return Math.Exp(InnerProducts(bestrow, pidx)) / denom
        Else
            ' In the other mode each row weighs in by the reciprocal of its value, so smaller is
            ' better. For example, [2, 4] with G3 = 1 gives 0.5 / (0.5 + 0.25) ≈ 0.667.
            denom = 0.0
            For ii = 0 To max - 1
                denom += 1 / InnerProducts(ii, pidx)
            Next
            If (denom = 0) Then
                Return 0.0
            End If

            Return 1 / InnerProducts(bestrow, pidx) / denom
        End If
    End Function
    ''' <summary>
    ''' Opens the compiled help file at its table of contents. The path comes from
    ''' InstallInfo.GetPath(False).
    ''' </summary>
    Private Sub dolphinHelpCommandBarButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles dolphinHelpCommandBarButton.Click
        Trace.WriteLine("    Handling Dolphin Click")
        Trace.Flush()
        Dim code As InstallInfo = New InstallInfo()
        ' Stored in the class-level helpFile rather than a local, so helpCommandBarButton_Click
        ' can later open a topic in the same file.
        helpFile = InstallInfo.GetPath(False) + "MExl.chm"
        Dim navigator As HelpNavigator = HelpNavigator.TableOfContents
        Dim parent As Control = New System.Windows.Forms.Control()
        Try
            ' A new, unparented Control serves as the owner window. Any failure is only written to
            ' the trace, so the user sees nothing when help cannot open.
            Help.ShowHelp(parent, helpFile, HelpNavigator.TableOfContents)
            Trace.WriteLine("    ... and I think that I managed to show help.")
            Trace.Flush()
        Catch ex As Exception
            Trace.WriteLine(ex.ToString())
            Trace.Flush()
        End Try
    End Sub

    ''' <summary>
    ''' Opens a single topic in helpFile. It does not set the path itself, so it relies on helpFile
    ''' already holding a value, for example from the Dolphin handler.
    ''' </summary>
    Private Sub helpCommandBarButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles helpCommandBarButton.Click
        Trace.WriteLine("    Handling right-menu help click")
        Trace.Flush()
        Dim navigator As HelpNavigator = HelpNavigator.TableOfContents
        Dim parent As Control = New System.Windows.Forms.Control()
        Try
            ' The topic is a path inside the help file, not on disk.
            Help.ShowHelp(parent, helpFile, HelpNavigator.Topic, "Positioning\Interpreting_Perceptual_Maps.htm")
            Trace.WriteLine("    ... and I think that I managed to show help.")
            Trace.Flush()
        Catch ex As Exception
            Trace.WriteLine(ex.ToString())
            Trace.Flush()
        End Try
    End Sub

    ''' <summary>
    ''' Shows the about form modally; the click returns only after it is closed.
    ''' </summary>
    Private Sub valraRoAboutButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles valraRoAboutButton.Click
        Dim valraRoAbout As New frmAboutValraRo
        valraRoAbout.ShowDialog()
    End Sub


    ''' <summary>
    ''' Returns True only when frmTutorial says this model still needs a reminder and the user
    ''' closes the tutorial form with OK. Callers treat True as "the user chose the tutorial" and
    ''' skip the command they were about to run.
    ''' </summary>
    Private Function TryTutorial(ByVal thismod As String) As Boolean
        If frmTutorial.NeedsReminder(thismod) Then
            Dim tutor As New frmTutorial
            tutor.sModel = thismod
            If tutor.ShowDialog() = DialogResult.OK Then
                Return True
            End If
            Return False

        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns True when Excel lets its Interactive property be written. Otherwise it warns the
    ''' user with sender as the command's name and returns False, so callers can abandon the
    ''' command.
    ''' </summary>
    Private Function CheckExcelInEditMode(ByVal sender As String) As Boolean
        Dim ok As Boolean = False
        Try
        Catch ex As Exception
            Trace.WriteLine("    CheckExcelInEditMode:  Fail on license")
            Trace.WriteLine(ex.ToString)
            Trace.WriteLine(ex.StackTrace)
            Trace.Flush()
        End Try
        Try
            Trace.WriteLine("    Saving old Interactive")
            Trace.Flush()
            ' The old value is saved and written back, so a successful check leaves Excel's state
            ' as it found it.
            Dim OldInteractive As Boolean = applicationObject.Interactive
            Trace.WriteLine("    Setting Interactive")
            Trace.Flush()
            ' If this write throws, ok = True and the Return are skipped, and control falls
            ' through to the warning below.
            applicationObject.Interactive = False
            Trace.WriteLine("    Resetting old Interactive")
            Trace.Flush()
            applicationObject.Interactive = OldInteractive
            ok = True
            Return ok
        Catch ex As Exception
            Trace.WriteLine("    CheckExcelInEditMode:  Fail on Interactive")
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
        End Try

        'The following doesn't fail when in edit mode, so it only traces the host's state: once Interactive has failed, the command is canceled.
        Try
            ' Writing ReferenceStyle back to itself changes nothing; only a failure here leaves a
            ' mark, in the trace.
            applicationObject.ReferenceStyle = applicationObject.ReferenceStyle
        Catch ex As Exception
            Trace.WriteLine("    CheckExcelInEditMode:  Fail on Reference Style")
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
        End Try

        ' sender is the clicked button's Tag, so with a Tag of "BASS Template" the box reads "BASS
        ' Template Canceled!" in both title and text.
        MessageBox.Show(sender + " Canceled! " + vbCrLf + _
            "Usually caused by being left in edit mode in Excel.  " + _
            "Please finish current edits and try again. ", _
            sender + " Canceled! ", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Return False
    End Function


    ''' <summary>
    ''' Unlike the other tutorial handlers, this neither marks a tutorial, switches culture nor
    ''' catches exceptions.
    ''' </summary>
    Private Sub gettingStartedCommandBarButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles gettingStartedCommandBarButton.Click
        Dim thistutorial As New Tutorials
        thistutorial.GettingStarted()
    End Sub

    ''' <summary>
    ''' Marks the "bass" tutorial before anything can fail, then runs it under the en-US culture.
    ''' </summary>
    Private Sub BassTutorialCommandBarButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles BassTutorialCommandBarButton.Click
        frmTutorial.MarkTutorial("bass")
        Dim thread As Thread = Thread.CurrentThread
        Dim startingCulture As CultureInfo = thread.CurrentCulture
        Try
            Trace.WriteLine("    Handling Bass Tutorial click")
            Trace.Flush()
            ' en-US makes numbers format and parse with "." as the decimal separator. Under a
            ' culture such as de-DE, 1.5 would be written "1,5".
            thread.CurrentCulture = New CultureInfo("en-US")
            Dim thistutorial As New Tutorials
            thistutorial.ShowBass()
        Catch ex As Exception
            Trace.WriteLine("    Exception in Connect::BassTutorialCommandBarButton_Click:")
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
            ' After a failure, Excel gets screen updating and automatic calculation back whatever
            ' state the tutorial left it in.
            applicationObject.ScreenUpdating = True
            applicationObject.Calculation = Microsoft.Office.Interop.Excel.XlCalculation.xlCalculationAutomatic
        Finally
            ' Runs on success, on failure and on early return, so the caller's culture always
            ' comes back.
            thread.CurrentCulture = startingCulture
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as the Bass tutorial, marking "clv" and calling ShowCLV.
    ''' </summary>
    Private Sub CLVTutorialCommandBarButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles CLVTutorialCommandBarButton.Click
        frmTutorial.MarkTutorial("clv")
        Dim thread As Thread = Thread.CurrentThread
        Dim startingCulture As CultureInfo = thread.CurrentCulture
        Try
            Trace.WriteLine("    Handling CLV Tutorial click")
            Trace.Flush()
            thread.CurrentCulture = New CultureInfo("en-US")
            Dim thistutorial As New Tutorials
            thistutorial.ShowCLV()
        Catch ex As Exception
            Trace.WriteLine("    Exception in Connect::CLVTutorialCommandBarButton_Click:")
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
            applicationObject.ScreenUpdating = True
            applicationObject.Calculation = Microsoft.Office.Interop.Excel.XlCalculation.xlCalculationAutomatic
        Finally
            thread.CurrentCulture = startingCulture
        End Try
    End Sub

    ''' <summary>
    ''' Marks "conj" but, unlike its neighbours, keeps the current culture and does not catch
    ''' exceptions from ShowConjoint.
    ''' </summary>
    Private Sub conjTutorialCommandBarButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles conjTutorialCommandBarButton.Click
        frmTutorial.MarkTutorial("conj")
        Dim thistutorial As New Tutorials
        thistutorial.ShowConjoint()
    End Sub

    ''' <summary>
    ''' Same pattern as the Bass tutorial, marking "ge" and calling ShowGE.
    ''' </summary>
    Private Sub GETutorialCommandBarButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles GETutorialCommandBarButton.Click
        frmTutorial.MarkTutorial("ge")
        Dim thread As Thread = Thread.CurrentThread
        Dim startingCulture As CultureInfo = thread.CurrentCulture
        Try
            Trace.WriteLine("    Handling GE Tutorial click")
            Trace.Flush()
            thread.CurrentCulture = New CultureInfo("en-US")
            Dim thistutorial As New Tutorials
            thistutorial.ShowGE()
        Catch ex As Exception
            Trace.WriteLine("    Exception in Connect::GETutorialCommandBarButton_Click:")
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
            applicationObject.ScreenUpdating = True
            applicationObject.Calculation = Microsoft.Office.Interop.Excel.XlCalculation.xlCalculationAutomatic
        Finally
            thread.CurrentCulture = startingCulture
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern, marking "pos" and calling ShowPositioning.
    ''' </summary>
    Private Sub posTutorialCommandBarButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles posTutorialCommandBarButton.Click
        frmTutorial.MarkTutorial("pos")
        Dim thread As Thread = Thread.CurrentThread
        Dim startingCulture As CultureInfo = thread.CurrentCulture
        Try
            Trace.WriteLine("    Handling Positioning Tutorial click")
            Trace.Flush()
            thread.CurrentCulture = New CultureInfo("en-US")
            Dim thistutorial As New Tutorials
            thistutorial.ShowPositioning()
        Catch ex As Exception
            Trace.WriteLine("    Exception in Connect::posTutorialCommandBarButton_Click:")
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
            applicationObject.ScreenUpdating = True
            applicationObject.Calculation = Microsoft.Office.Interop.Excel.XlCalculation.xlCalculationAutomatic
        Finally
            thread.CurrentCulture = startingCulture
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern, marking "price" and calling ShowPricing.
    ''' </summary>
    Private Sub priceTutorialCommandBarButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles priceTutorialCommandBarButton.Click
        frmTutorial.MarkTutorial("price")
        Dim thread As Thread = Thread.CurrentThread
        Dim startingCulture As CultureInfo = thread.CurrentCulture
        Try
            Trace.WriteLine("    Handling Pricing Tutorial click")
            Trace.Flush()
            thread.CurrentCulture = New CultureInfo("en-US")
            Dim thistutorial As New Tutorials
            thistutorial.ShowPricing()
        Catch ex As Exception
            Trace.WriteLine("    Exception in Connect::priceTutorialCommandBarButton_Click:")
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
            applicationObject.ScreenUpdating = True
            applicationObject.Calculation = Microsoft.Office.Interop.Excel.XlCalculation.xlCalculationAutomatic
        Finally
            thread.CurrentCulture = startingCulture
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern, marking "ra" and calling ShowRA.
    ''' </summary>
    Private Sub RATutorialCommandBarButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles RATutorialCommandBarButton.Click
        frmTutorial.MarkTutorial("ra")
        Dim thread As Thread = Thread.CurrentThread
        Dim startingCulture As CultureInfo = thread.CurrentCulture
        Try
            Trace.WriteLine("    Handling Resource Allocation Tutorial click")
            Trace.Flush()
            thread.CurrentCulture = New CultureInfo("en-US")
            Dim thistutorial As New Tutorials
            thistutorial.ShowRA()
        Catch ex As Exception
            Trace.WriteLine("    Exception in Connect::RATutorialCommandBarButton_Click:")
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
            applicationObject.ScreenUpdating = True
            applicationObject.Calculation = Microsoft.Office.Interop.Excel.XlCalculation.xlCalculationAutomatic
        Finally
            thread.CurrentCulture = startingCulture
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern, marking "clust" and calling ShowCluster.
    ''' </summary>
    Private Sub clustTutorialCommandBarButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles clustTutorialCommandBarButton.Click
        frmTutorial.MarkTutorial("clust")
        Dim thread As Thread = Thread.CurrentThread
        Dim startingCulture As CultureInfo = thread.CurrentCulture
        Try
            Trace.WriteLine("    Handling Cluster Tutorial click")
            Trace.Flush()
            thread.CurrentCulture = New CultureInfo("en-US")
            Dim thistutorial As New Tutorials
            thistutorial.ShowCluster()
        Catch ex As Exception
            Trace.WriteLine("    Exception in Connect::clustTutorialCommandBarButton_Click:")
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
            applicationObject.ScreenUpdating = True
            applicationObject.Calculation = Microsoft.Office.Interop.Excel.XlCalculation.xlCalculationAutomatic
        Finally
            thread.CurrentCulture = startingCulture
        End Try
    End Sub

    ''' <summary>
    ''' Builds the BASS template in the active Excel instance, unless the user is sent to the
    ''' tutorial or Excel is busy editing.
    ''' </summary>
    Private Sub BASSTmplCommandBarButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles BASSTmplCommandBarButton.Click
        Trace.WriteLine("    Handling BASS Template")
        Trace.Flush()
        ' True means the user accepted the tutorial, so the template is not created.
        If TryTutorial("bass") Then
            Return
        End If
        Dim thisanalysis As New BassAnalysis
        Dim thread As Thread = Thread.CurrentThread
        Dim startingCulture As CultureInfo = thread.CurrentCulture
        Try
            ' The edit-mode check runs before the culture switch. Its Return still passes through
            ' Finally, which resets the culture unchanged.
            If Not CheckExcelInEditMode(Ctrl.Tag) Then
                Return
            End If
            thread.CurrentCulture = New CultureInfo("en-US")
            thisanalysis.CreateTemplate(Me.applicationObject)
        Catch ex As Exception
            Trace.WriteLine("    Exception in Connect::BASSTmplCommandBarButton_Click:")
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
            ' Unlike the tutorial handlers, failures are shown to the user, and Excel's screen
            ' updating and calculation mode are left as they are.
            MsgBox(ex.Message)
        Finally
            thread.CurrentCulture = startingCulture
        End Try

    End Sub

    ''' <summary>
    ''' Runs the BASS analogy estimate with the same tutorial and edit-mode gates as the template
    ''' handler.
    ''' </summary>
    Private Sub BASSRunEstimatedAnalogyCommandBarButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles BASSRunEstimatedAnalogyCommandBarButton.Click
        Trace.WriteLine("    Handling BASS Estimate Parameters Using Analogy")
        Trace.Flush()
        If TryTutorial("bass") Then
            Return
        End If
        Dim thisbass As New BassAnalysis
        Dim thread As Thread = Thread.CurrentThread
        Dim startingCulture As CultureInfo = thread.CurrentCulture
        Try
            ' Here the culture is switched before the edit-mode check, so the warning box, if
            ' shown, appears under en-US. Finally restores the culture on every path.
            thread.CurrentCulture = New CultureInfo("en-US")
            If Not CheckExcelInEditMode(Ctrl.Tag) Then
                Return
            End If
            thisbass.RunAnalogy(applicationObject)
        Catch ex As Exception
            Trace.WriteLine("    Exception in Connect::BASSRunEstimatedAnalogyCommandBarButton_Click:")
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
            MsgBox(ex.Message)
        Finally
            thread.CurrentCulture = startingCulture
        End Try
    End Sub
End Class
