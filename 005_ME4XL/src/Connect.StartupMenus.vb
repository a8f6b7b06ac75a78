' Runs once per session when Excel finishes loading the add-in. It works out which analysis
' features the current license unlocks, then rebuilds the add-in's popup menu on the active menu
' bar with those features switched on or off. The license flow reads a Licensing object and may
' show an expiry or activation dialog and a model-choice dialog. All of that is reduced to one
' Licensing.MenuModel value held in the local model. Each analysis submenu then gets its buttons;
' the created controls are kept in Connect's fields, and the TRACE constant turns on the numbered
' trace messages wrapped in #If blocks.
#Const TRACE = True

Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Extensibility

Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Excel = Microsoft.Office.Interop.Excel
Imports EXCELROUTINES = ME4XL.ExcelMktgRoutines
Imports CONJOINTLIB

Partial Public Class Connect
    Implements Extensibility.IDTExtensibility2


    ''' <summary>
    ''' Late in Excel's startup, chooses the feature set from the license state and builds the menu.
    ''' The method returns nothing and reports failures only to the trace listeners, so a problem
    ''' never interrupts Excel's own startup.
    ''' </summary>
    Public Sub OnStartupComplete(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnStartupComplete

#If TRACE Then
        Trace.WriteLine("Hit OnStartupComplete")
        Trace.Flush()
#End If
        ' bDidStartup is set before any license or menu work starts. A second call on the same
        ' Connect instance therefore returns at once, even if the first call failed partway, which
        ' keeps the license dialogs from appearing twice and stops a second set of menus from
        ' being added.
        If bDidStartup Then
            Trace.WriteLine("SC0003 ABORT!  Already did this once.")
            Trace.Flush()
            Exit Sub
        Else
            bDidStartup = True
        End If

#If TRACE Then
        Trace.WriteLine("SC0001:  Starting OnStartupComplete")
        Trace.Flush()
#End If

        Dim objCommandBars As Object
        Dim bNotRegistered As Boolean ' Trial Run?
        Dim appPath As String ' Path for the install

        ' Any exception from here to the end stops the menu build where it stands. The only
        ' handler is the catch at the bottom, which traces and shows nothing to the user, so a
        ' failure can leave a menu with only some of its submenus or buttons.
        Try
#If TRACE Then
            Trace.WriteLine("SC0002:  Finding home directory ")
            Trace.Flush()
#End If
            Dim Installer As New InstallInfo()

            ' helpFile is formed by plain concatenation, so GetPath(False) must return a directory
            ' that already ends with a path separator; otherwise the file name is glued onto the
            ' folder name.
            appPath = InstallInfo.GetPath(False)
            helpFile = appPath & "MExl.chm"
#If TRACE Then
            Trace.WriteLine("SC0003:  Checking license... ")
            Trace.Flush()
#End If
            Dim aboutBox As New frmSplash

            bNotRegistered = False
            Try

            Catch ex As Exception
                MessageBox.Show(ex.Message)
                Trace.WriteLine(ex.Message)
                Trace.WriteLine(ex.InnerException)
                Trace.WriteLine(ex.StackTrace)

            Finally
                Trace.Flush()
            End Try

            bDemo = False

            Dim model As Licensing.MenuModel = Nothing
            ' model starts at None, which turns off every gated Run or Estimate button below. It
            ' only rises to All or a single feature through one of the license branches that
            ' follow.
            model = Licensing.MenuModel.None

            lfileLicense = New Licensing
            ' The status refresh, the back-reference to this Connect and the reload all happen
            ' before any check. Everything below reads m_license and m_trialLicense as they stand
            ' after this reload.
            lfileLicense.RefreshLicenseStatus()
            lfileLicense.appy = Me
            lfileLicense.ReloadLicense()

#If TRACE Then
            ' Concatenation writes the enum's numeric value, not its name, so trace readers see
            ' numbers such as the value of None.
            Trace.WriteLine("SC0004:  MenuModel = " & model)
            Trace.Flush()
#End If

            ' A positive CustomerID is treated as an activated license and a CustomerID of 0 as
            ' none; the second case is handled further down. A negative CustomerID enters neither
            ' branch, so model stays as set by the model-choice check alone.
            If lfileLicense.m_license.Customer.CustomerID > 0 Then

#If TRACE Then
                Trace.WriteLine("SC0005A:LOG: " & lfileLicense.m_license.EffectiveStartDate & " to " & lfileLicense.m_license.EffectiveEndDate)
                Trace.Flush()
#End If

                ' Both comparisons are strict: the license must have started before now and must
                ' end after now. A license whose end date has passed skips the product check and
                ' the expiry warning and leaves model at None.
                If lfileLicense.m_license.EffectiveEndDate > Date.Now _
                    AndAlso lfileLicense.m_license.EffectiveStartDate < Date.Now Then


                    ' The product ID is compared with one fixed value. On a mismatch the user is
                    ' told and model stays None, but the expiry check below still runs for that
                    ' license.
                    If lfileLicense.m_license.Product.ProductID = 262816 Then 'Marketing Engineering commercial license
                        model = Licensing.MenuModel.All
                    Else
                        MessageBox.Show("The License Id used does not match the Marketing Engineering product being activated.  Our commercial and academic licenses are specific to their respective products.  Please make sure you have installed the correct product for the license you are using.  Please contact support@vendor.example for additional assistance.")
                        Trace.WriteLine("SC0005A:wrongProduct")

                    End If

#If TRACE Then
                    Trace.WriteLine("SC0005A:  MenuModel = " & model)
                    Trace.Flush()
#End If

                    ' Days is the whole number of days left, with the hours split off. For
                    ' example, 10 days 5 hours left gives Days = 10 and Hours = 5, so the dialog
                    ' opens. With 14 days 23 hours left, Days = 14 and it still opens. With 15
                    ' days 0 hours left, Days = 15 and it does not.
                    Dim remainingTime As TimeSpan = lfileLicense.m_license.EffectiveEndDate - Date.Now
                    If remainingTime.Days <= 14 Then
                        Dim aboutMEXLForm As New frmAboutMEXL(lfileLicense)
                        aboutMEXLForm.m_daysLeft = remainingTime.Days
                        aboutMEXLForm.m_hoursLeft = remainingTime.Hours
                        aboutMEXLForm.ShowDialog()
                        ' The dialog is given lfileLicense, so the license is reloaded after it
                        ' closes. model is not recomputed from the reloaded product or dates; only
                        ' the UserDefinedNumber1 and CustomerID checks below see the reloaded
                        ' state.
                        lfileLicense.ReloadLicense()
                    End If

                Else
#If TRACE Then
                    Trace.WriteLine("SC0005A:  MenuModel = " & model & ", do not like the date on Current License")
                    Trace.Flush()
#End If

                End If
            End If

            ' A value of -1 means no single menu model has been chosen. If the user confirms with
            ' OK, the choice is stored in the in-memory license and replaces model, even when
            ' model was already All. If the user cancels, model keeps its current value and
            ' UserDefinedNumber1 stays -1.
            If lfileLicense.m_license.UserDefinedNumber1 = -1 Then
                Dim objLicenseModelForm As New frmLicenseModel
                If objLicenseModelForm.ShowDialog() = DialogResult.OK Then
                    lfileLicense.m_license.UserDefinedNumber1 = objLicenseModelForm.model
                    model = lfileLicense.m_license.UserDefinedNumber1
                End If
                Trace.WriteLine("SC0005B:  MenuModel = " & model)
            End If


            ' With no activated customer, model is reset to None, whatever the branch above set.
            ' Only a valid trial license raises it back to All before the dialog below.
            If lfileLicense.m_license.Customer.CustomerID = 0 Then
                model = Licensing.MenuModel.None
#If TRACE Then
                Trace.WriteLine("SC0005C:  MenuModel = " & model)
                Trace.Flush()
#End If
                If lfileLicense.m_trialLicense.IsValid() Then
                    model = Licensing.MenuModel.All
#If TRACE Then
                    Trace.WriteLine("SC0005C trial save:  MenuModel = " & model)

#End If
                End If
                ' This dialog opens on every startup without an activated customer, whether or not
                ' a trial is valid. Reloading afterwards lets an activation made in the dialog
                ' take effect in this same session.
                Dim objAboutMEXL As New frmAboutMEXL(lfileLicense)
                objAboutMEXL.ShowDialog()
                lfileLicense.ReloadLicense()

                ' The activation check runs again on the reloaded license, but unlike the first
                ' branch it compares only the product ID, not the start and end dates. A matching
                ' product gives All; a mismatch keeps the None-or-trial value chosen above.
                If lfileLicense.m_license.Customer.CustomerID > 0 Then
                    If lfileLicense.m_license.Product.ProductID = 262816 Then 'Marketing Engineering commercial license
                        model = Licensing.MenuModel.All
                    Else
                        MessageBox.Show("The License Id used does not match the Marketing Engineering product being activated.  Our commercial and academic licenses are specific to their respective products.  Please make sure you have installed the correct product for the license you are using.  Please contact support@vendor.example for additional assistance.")
                        Trace.WriteLine("SC0005A:wrongProduct")
                    End If
#If TRACE Then
                    Trace.WriteLine("SC0005CA:  MenuModel = " & model)
                    Trace.Flush()
#End If
                End If


                ' Same model-choice step as above, applied to the reloaded license. OK replaces
                ' model with the selected value; cancel keeps it.
                If lfileLicense.m_license.UserDefinedNumber1 = -1 Then
                    Dim objLicenseModelForm As New frmLicenseModel
                    If objLicenseModelForm.ShowDialog() = DialogResult.OK Then
                        lfileLicense.m_license.UserDefinedNumber1 = objLicenseModelForm.model
                        model = lfileLicense.m_license.UserDefinedNumber1
                    End If
                    Trace.WriteLine("SC0005CB:  MenuModel = " & model)
                End If

            End If

#If TRACE Then
            Trace.WriteLine("SC0006:  MenuModel = " & model)
            Trace.Flush()

            Trace.Flush()
#End If


#If TRACE Then
            ' objCommandBars is declared As Object, so every CommandBars member used below is
            ' resolved at run time. A misspelt member therefore fails only when that line runs,
            ' landing in the nearest catch.
            Trace.WriteLine("SC0020:  Starting OnStartupComplete work")
            Trace.Flush()
#End If
            ' Every macro that wants to make the ME* environment available must have this code
            objCommandBars = applicationObject.CommandBars
#If TRACE Then
            Trace.WriteLine("   OnStartupComplete:  got objCommandBars")
            Trace.Flush()
#End If

            ' Looking up a control by a caption that is not on the bar throws, so the first failed
            ' Delete jumps to the catch. For example, with two leftover copies, the first two
            ' Deletes succeed, the third throws, and the trace then still says "not present...
            ' creating" even though two copies were removed.
            Try
                Trace.WriteLine("Active Menu Bar is named " & objCommandBars.ActiveMenuBar.Name)
                Trace.WriteLine(objCommandBars.ActiveMenuBar.Index & " of " & objCommandBars.Count & " bars")
                Trace.Flush()

                objCommandBars.ActiveMenuBar.Controls(menuName).Delete()
                Trace.WriteLine("ME►XL menu present... re-creating")
                Trace.Flush()
                objCommandBars.ActiveMenuBar.Controls(menuName).Delete()
                objCommandBars.ActiveMenuBar.Controls(menuName).Delete()
                Trace.WriteLine("ME►XL menu present other times, too")
                Trace.Flush()
            Catch exMeMenu As Exception
                Trace.WriteLine("ME►XL menu not present... creating")
                Trace.Flush()
            End Try


            Try
                ' Menus with these captions are removed if they are on the active menu bar. Each
                ' removal sits in its own Try, so a missing menu does not stop the next removal or
                ' the build that follows.
                objCommandBars.ActiveMenuBar.Controls("MExl").Delete()
                Trace.WriteLine("MExl menu deleted... ")
                Trace.Flush()
            Catch exMeMenu As Exception
                Trace.WriteLine("MExl menu not present... ")
                Trace.Flush()
            End Try

            Try
                objCommandBars.ActiveMenuBar.Controls("ValraRo").Delete()
                Trace.WriteLine("ValraRo menu deleted... ")
                Trace.Flush()
            Catch exMeMenu As Exception
                Trace.WriteLine("ValraRo menu not present... ")
                Trace.Flush()
            End Try


            ' The Temporary argument is omitted, so Office keeps this popup on the menu bar after
            ' Excel closes. That is why the deletions above must run first; without them each
            ' startup would add another copy. With no Before argument, the popup is appended at
            ' the end of the active menu bar.
            objMainMktgMenu = CType(objCommandBars.ActiveMenuBar.Controls.Add(Type:=MsoControlType.msoControlPopup), CommandBarPopup)
#If TRACE Then
            Trace.WriteLine("   OnStartupComplete:  added popup")
            Trace.Flush()
#End If
            ' The deletion lookup at the next startup finds this popup by menuName, so this
            ' caption and that lookup must use the same value.
            objMainMktgMenu.Caption = menuName

            '***** ANALYSIS MENUS

            objBassMenu = objMainMktgMenu.Controls.Add(Type:=MsoControlType.msoControlPopup)
            ' Submenus appear in the order they are added here. That order is alphabetical by
            ' caption, not the order in which their buttons are filled in below.
            objBassMenu.Caption = "Bass Forecasting Model"

            objConjMenu = objMainMktgMenu.Controls.Add(Type:=MsoControlType.msoControlPopup)
            objConjMenu.Caption = "Conjoint"

            objMNLMenu = objMainMktgMenu.Controls.Add(Type:=MsoControlType.msoControlPopup)
            objMNLMenu.Caption = "Customer Choice (Logit)"

            objCLVMenu = objMainMktgMenu.Controls.Add(Type:=MsoControlType.msoControlPopup)
            objCLVMenu.Caption = "Customer Lifetime Value"

            objGEMenu = objMainMktgMenu.Controls.Add(Type:=MsoControlType.msoControlPopup)
            objGEMenu.Caption = "GE Portfolio Matrix"

            objPosMenu = objMainMktgMenu.Controls.Add(Type:=MsoControlType.msoControlPopup)
            objPosMenu.Caption = "Positioning"

            objPriceMenu = objMainMktgMenu.Controls.Add(Type:=MsoControlType.msoControlPopup)
            objPriceMenu.Caption = "Pricing"

            objRAMenu = objMainMktgMenu.Controls.Add(Type:=MsoControlType.msoControlPopup)
            objRAMenu.Caption = "Resource Allocation"

            objClustMenu = objMainMktgMenu.Controls.Add(Type:=MsoControlType.msoControlPopup)
            objClustMenu.Caption = "Segmentation and Classification"


            '-- BASS MENU ------------------------------------------------------------------------------
            BASSTmplCommandBarButton = objBassMenu.Controls.Add(Type:=MsoControlType.msoControlButton)
            ' Template-creation buttons set Enabled = True with no license check, so a user with
            ' model None can still create templates but not run the gated analyses.
            With BASSTmplCommandBarButton
                .Caption = "Create Template"
                .Style = MsoButtonStyle.msoButtonCaption
                .Tag = "BASS Template"
                ' OnAction of the form "!<ProgID>" sends the click to the COM add-in registered
                ' under that ProgID. Every button in this menu uses the same string, so its Tag is
                ' the value that tells one button from another. Tags must stay unique and must
                ' match whatever compares them.
                .OnAction = "!<ME4XL.Connect>"
                .Visible = True
                .Enabled = True
            End With


            BASSRunEstimatedAnalogyCommandBarButton = objBassMenu.Controls.Add(Type:=MsoControlType.msoControlButton)
            With BASSRunEstimatedAnalogyCommandBarButton
                .Caption = "Estimate Parameters Using Analogy"
                .Style = MsoButtonStyle.msoButtonCaption
                .Tag = "BASS Estimate Parameters Using Analogy"
                .OnAction = "!<ME4XL.Connect>"
                .Visible = True
                ' Gated buttons follow one rule: they are enabled when model is All or the
                ' submenu's own value, and disabled otherwise. For example, model = Pricing
                ' enables only the pricing Run button, while the Bass Create Template button stays
                ' enabled and the Bass estimation buttons are disabled.
                If (model = Licensing.MenuModel.All) Or (model = Licensing.MenuModel.Bass) Then
                    .Enabled = True
                Else
                    .Enabled = False
                End If
            End With

            BASSRunEstimatedPastDataCommandBarButton = objBassMenu.Controls.Add(Type:=MsoControlType.msoControlButton)
            With BASSRunEstimatedPastDataCommandBarButton
                .Caption = "Estimate Parameters from Past Data"
                .Style = MsoButtonStyle.msoButtonCaption
                .Tag = "BASS Estimate Parameters from Past Data"
                .OnAction = "!<ME4XL.Connect>"
                .Visible = True
                If (model = Licensing.MenuModel.All) Or (model = Licensing.MenuModel.Bass) Then
                    .Enabled = True
                Else
                    .Enabled = False
                End If
            End With

            BASSRunAnalysisCommandBarButton = objBassMenu.Controls.Add(Type:=MsoControlType.msoControlButton)
            With BASSRunAnalysisCommandBarButton
                .Caption = "Run Analysis"
                .Style = MsoButtonStyle.msoButtonCaption
                .Tag = "BASS Run Analysis"
                .OnAction = "!<ME4XL.Connect>"
                .Visible = True
                If (model = Licensing.MenuModel.All) Or (model = Licensing.MenuModel.Bass) Then
                    .Enabled = True
                Else
                    .Enabled = False
                End If
            End With

            BassTutorialCommandBarButton = objBassMenu.Controls.Add(Type:=MsoControlType.msoControlButton)
            With BassTutorialCommandBarButton
                ' BeginGroup draws a separator above the tutorial entry, so it sits apart from the
                ' analysis commands. FaceId TutorialID gives all tutorial entries the same icon.
                .BeginGroup = True
                .Caption = "Bass Tutorial (PDF)"
                .Style = MsoButtonStyle.msoButtonIconAndCaption
                .FaceId = TutorialID
                .Tag = "Bass Tutorial (PDF)"
                .OnAction = "!<ME4XL.Connect>"
                .Visible = True
                .Enabled = True
            End With


#If TRACE Then
            Trace.WriteLine("   OnStartupComplete:  wrote Bass")
            Trace.Flush()
#End If
            '-- END BASS MENU -----------------------------------------------------------------------


            '-- PRICING MENU ------------------------------------------------------------------------------

            priceTmplCommandBarButton = objPriceMenu.Controls.Add(Type:=MsoControlType.msoControlButton)
            ' Pricing submenu: one ungated template button, one Run button gated on All or
            ' Pricing, and a tutorial entry.
            With priceTmplCommandBarButton
                .Caption = "Create Template"
                .Style = MsoButtonStyle.msoButtonCaption
                .Tag = "Pricing Template"
                .OnAction = "!<ME4XL.Connect>"
                .Visible = True
                .Enabled = True
            End With

            priceRunCommandBarButton = objPriceMenu.Controls.Add(Type:=MsoControlType.msoControlButton)
            With priceRunCommandBarButton
                .Caption = "Run Analysis"
                .Style = MsoButtonStyle.msoButtonCaption
                .Tag = "Pricing Analysis"
                .OnAction = "!<ME4XL.Connect>"
                .Visible = True
                If (model = Licensing.MenuModel.All) Or (model = Licensing.MenuModel.Pricing) Then
                    .Enabled = True
                Else
                    .Enabled = False
                End If
            End With


            priceTutorialCommandBarButton = objPriceMenu.Controls.Add(Type:=MsoControlType.msoControlButton)
            ' Enabled is not set on this tutorial button, so it keeps whatever state Controls.Add
            ' gives a new button. The same is true of the positioning, GE and segmentation
            ' tutorial buttons and the last five top-level buttons.
            With priceTutorialCommandBarButton
                .BeginGroup = True
                .Caption = "Pricing Tutorial (PDF)"
                .Style = MsoButtonStyle.msoButtonIconAndCaption
                .FaceId = TutorialID
                .Tag = "Pricing Tutorial (PDF)"
                .OnAction = "!<ME4XL.Connect>"
                .Visible = True
            End With

#If TRACE Then
            Trace.WriteLine("   OnStartupComplete:  wrote Pricing")
            Trace.Flush()
#End If

            '-- POSITIONING MENU ----------------------------------------------------------------------------------------------------

            posTmplCommandBarButton = objPosMenu.Controls.Add(Type:=MsoControlType.msoControlButton)
            ' Positioning follows the pricing pattern, with its Run button gated on All or
            ' Positioning.
            With posTmplCommandBarButton
                .Caption = "Create Template"
                .Style = MsoButtonStyle.msoButtonCaption
                .Tag = "Positioning Template"
                .OnAction = "!<ME4XL.Connect>"
                .Visible = True
                .Enabled = True
            End With

            posRunCommandBarButton = objPosMenu.Controls.Add(Type:=MsoControlType.msoControlButton)
            With posRunCommandBarButton
                .Caption = "Run Analysis"
                .Style = MsoButtonStyle.msoButtonCaption
                .Tag = "Positioning Analysis"
                .OnAction = "!<ME4XL.Connect>"
                .Visible = True
                If (model = Licensing.MenuModel.All) Or (model = Licensing.MenuModel.Positioning) Then
                    .Enabled = True
                Else
                    .Enabled = False
                End If
            End With

            posTutorialCommandBarButton = objPosMenu.Controls.Add(Type:=MsoControlType.msoControlButton)
            With posTutorialCommandBarButton
                .BeginGroup = True
                .Caption = "Positioning Tutorial (PDF)"
                .Style = MsoButtonStyle.msoButtonIconAndCaption
                .FaceId = TutorialID
                .Tag = "Positioning Tutorial (PDF)"
                .OnAction = "!<ME4XL.Connect>"
                .Visible = True
            End With
#If TRACE Then
            Trace.WriteLine("   OnStartupComplete:  wrote Positioning")
            Trace.Flush()
#End If
            '-- GE MENU ----------------------------------------------------------------------------------------------------

            GETmplCommandBarButton = objGEMenu.Controls.Add(Type:=MsoControlType.msoControlButton)
            ' GE portfolio submenu: the template is ungated, Run is gated on All or GE, and a
            ' tutorial entry follows.
            With GETmplCommandBarButton
                .Caption = "Create Template"
                .Style = MsoButtonStyle.msoButtonCaption
                .Tag = "GE Template"
                .OnAction = "!<ME4XL.Connect>"
                .Visible = True
                .Enabled = True
            End With

            GERunCommandBarButton = objGEMenu.Controls.Add(Type:=MsoControlType.msoControlButton)
            With GERunCommandBarButton
                .Caption = "Run Analysis"
                .Style = MsoButtonStyle.msoButtonCaption
                .Tag = "GE Analysis"
                .OnAction = "!<ME4XL.Connect>"
                .Visible = True
                If (model = Licensing.MenuModel.All) Or (model = Licensing.MenuModel.GE) Then
                    .Enabled = True
                Else
                    .Enabled = False
                End If
            End With

            GETutorialCommandBarButton = objGEMenu.Controls.Add(Type:=MsoControlType.msoControlButton)
            With GETutorialCommandBarButton
                .BeginGroup = True
                .Caption = "GE Tutorial (PDF)"
                .Style = MsoButtonStyle.msoButtonIconAndCaption
                .FaceId = TutorialID
                .Tag = "GE Portfolio Tutorial (PDF)"
                .OnAction = "!<ME4XL.Connect>"
                .Visible = True

            End With
#If TRACE Then
            Trace.WriteLine("   OnStartupComplete:  wrote GE")
            Trace.Flush()
#End If
            '-- CONJOINT MENU ----------------------------------------------------------------------------------------------------

            conjStudyDesignTmplButton = objConjMenu.Controls.Add(Type:=MsoControlType.msoControlButton)
            ' In the conjoint submenu only the study-design template is ungated. The
            ' data-collection template, part-worth estimation, analysis template and Run buttons
            ' all need All or Conjoint.
            With conjStudyDesignTmplButton
                .Caption = "Create Study Design Template"
                .Style = MsoButtonStyle.msoButtonCaption
                .Tag = "Conjoint Study Design Template"
                .OnAction = "!<ME4XL.Connect>"
                .Visible = True
                .Enabled = True
            End With

            conjDataCollectTmplButton = objConjMenu.Controls.Add(Type:=MsoControlType.msoControlButton)
            With conjDataCollectTmplButton
                .Caption = "Create Data Collection Template"
                .Style = MsoButtonStyle.msoButtonCaption
                .Tag = "Conjoint Data Collection Template"
                .OnAction = "!<ME4XL.Connect>"
                .Visible = True
                If (model = Licensing.MenuModel.All) Or (model = Licensing.MenuModel.Conjoint) Then
                    .Enabled = True
                Else
                    .Enabled = False
                End If
            End With

            conjEstPrefPartWorthsButton = objConjMenu.Controls.Add(Type:=MsoControlType.msoControlButton)
            With conjEstPrefPartWorthsButton
                ' This separator splits the two design-stage template buttons from the estimation
                ' and analysis buttons below.
                .BeginGroup = True
                .Caption = "Estimate Preference Part Worths"
                .Style = MsoButtonStyle.msoButtonCaption
                .Tag = "Conjoint Preference Part Worths"
                .OnAction = "!<ME4XL.Connect>"
                .Visible = True
                If (model = Licensing.MenuModel.All) Or (model = Licensing.MenuModel.Conjoint) Then
                    .Enabled = True
                Else
                    .Enabled = False
                End If
            End With

            conjGenAnalysisTmplButton = objConjMenu.Controls.Add(Type:=MsoControlType.msoControlButton)
            With conjGenAnalysisTmplButton
                .Caption = "Create Analysis Template"
                .Style = MsoButtonStyle.msoButtonCaption
                .Tag = "Conjoint Analysis Template"
                .OnAction = "!<ME4XL.Connect>"
                .Visible = True
                If (model = Licensing.MenuModel.All) Or (model = Licensing.MenuModel.Conjoint) Then
                    .Enabled = True
                Else
                    .Enabled = False
                End If
            End With

            conjRunAnalysisButton = objConjMenu.Controls.Add(Type:=MsoControlType.msoControlButton)
            With conjRunAnalysisButton
                .Caption = "Run Analysis"
                .Style = MsoButtonStyle.msoButtonCaption
                .Tag = "Conjoint Run Analysis"
                .OnAction = "!<ME4XL.Connect>"
                .Visible = True
                If (model = Licensing.MenuModel.All) Or (model = Licensing.MenuModel.Conjoint) Then
                    .Enabled = True
                Else
                    .Enabled = False
                End If
            End With

            conjTutorialCommandBarButton = objConjMenu.Controls.Add(Type:=MsoControlType.msoControlButton)
            With conjTutorialCommandBarButton
                .BeginGroup = True
                .Caption = "Conjoint Tutorial (PDF)"
                .Style = MsoButtonStyle.msoButtonIconAndCaption
                .FaceId = TutorialID
                .Tag = "Conjoint Tutorial (PDF)"
                .OnAction = "!<ME4XL.Connect>"
                .Visible = True
                .Enabled = True
            End With
#If TRACE Then
            Trace.WriteLine("   OnStartupComplete:  wrote Conjoint")
            Trace.Flush()
#End If
            '-- MNL LOGIT MENU ----------------------------------------------------------------------------------------------------

            MNLTmplCommandBarButton = objMNLMenu.Controls.Add(Type:=MsoControlType.msoControlButton)
            ' Customer choice submenu: the template is ungated, and Run is gated on the
            ' CustomerChoice model value.
            With MNLTmplCommandBarButton
                .Caption = "Create Template"
                .Style = MsoButtonStyle.msoButtonCaption
                .Tag = "Create Customer Choice Template"
                .OnAction = "!<ME4XL.Connect>"
                .Visible = True
                .Enabled = True
            End With

            MNLRunCommandBarButton = objMNLMenu.Controls.Add(Type:=MsoControlType.msoControlButton)
            With MNLRunCommandBarButton
                .Caption = "Run Analysis"
                .Style = MsoButtonStyle.msoButtonCaption
                .Tag = "MNL Analysis"
                .OnAction = "!<ME4XL.Connect>"
                .Visible = True
                If (model = Licensing.MenuModel.All) Or (model = Licensing.MenuModel.CustomerChoice) Then
                    .Enabled = True
                Else
                    .Enabled = False
                End If
            End With

            MNLTutorialCommandBarButton = objMNLMenu.Controls.Add(Type:=MsoControlType.msoControlButton)
            With MNLTutorialCommandBarButton
                .BeginGroup = True
                .Caption = "Customer Choice Tutorial (PDF)"
                .Style = MsoButtonStyle.msoButtonIconAndCaption
                .FaceId = TutorialID
                .Tag = "Customer Choice Tutorial (PDF)"
                .OnAction = "!<ME4XL.Connect>"
                .Visible = True
                .Enabled = True
            End With
#If TRACE Then
            Trace.WriteLine("   OnStartupComplete:  wrote MNL")
            Trace.Flush()
#End If


            '-- CLV MENUS ----------------------------------------------------------------------------------------------------



            CLVTmplCommandBarButton = objCLVMenu.Controls.Add(Type:=MsoControlType.msoControlButton)
            ' Customer lifetime value submenu: the template is ungated, and Run is gated on All or
            ' CLV.
            With CLVTmplCommandBarButton
                .Caption = "Create Template"
                .Style = MsoButtonStyle.msoButtonCaption
                .Tag = "CLV Template"
                .OnAction = "!<ME4XL.Connect>"
                .Visible = True
                .Enabled = True
            End With

            CLVRunCommandBarButton = objCLVMenu.Controls.Add(Type:=MsoControlType.msoControlButton)
            With CLVRunCommandBarButton
                .Caption = "Run Analysis"
                .Style = MsoButtonStyle.msoButtonCaption
                .Tag = "CLV Analysis"
                .OnAction = "!<ME4XL.Connect>"
                .Visible = True
                If (model = Licensing.MenuModel.All) Or (model = Licensing.MenuModel.CLV) Then
                    .Enabled = True
                Else
                    .Enabled = False
                End If
            End With


            CLVTutorialCommandBarButton = objCLVMenu.Controls.Add(Type:=MsoControlType.msoControlButton)
            With CLVTutorialCommandBarButton
                .BeginGroup = True
                .Caption = "CLV Tutorial (PDF)"
                .Style = MsoButtonStyle.msoButtonIconAndCaption
                .FaceId = TutorialID
                .Tag = "CLV Tutorial (PDF)"
                .OnAction = "!<ME4XL.Connect>"
                .Visible = True
                .Enabled = True
            End With
#If TRACE Then
            Trace.WriteLine("   OnStartupComplete:  wrote CLV")
            Trace.Flush()
#End If

            '-- RESOURCE ALLOCATION MENU ----------------------------------------------------------------------------------------------------

            RATmplCommandBarButton = objRAMenu.Controls.Add(Type:=MsoControlType.msoControlButton)
            ' In the resource allocation submenu, both Calibrate Response Curves and Run Analysis
            ' are gated on All or ReAlloc; only the template is ungated.
            With RATmplCommandBarButton
                .Caption = "Create Template"
                .Style = MsoButtonStyle.msoButtonCaption
                .Tag = "Resource Allocator Template"
                .OnAction = "!<ME4XL.Connect>"
                .Visible = True
                .Enabled = True
            End With

            RACalibrateCommandBarButton = objRAMenu.Controls.Add(Type:=MsoControlType.msoControlButton)
            With RACalibrateCommandBarButton
                .Caption = "Calibrate Response Curves"
                .Style = MsoButtonStyle.msoButtonCaption
                .Tag = "Resource Allocator Calibrate"
                .OnAction = "!<ME4XL.Connect>"
                .Visible = True
                If (model = Licensing.MenuModel.All) Or (model = Licensing.MenuModel.ReAlloc) Then
                    .Enabled = True
                Else
                    .Enabled = False
                End If
            End With

            RARunCommandBarButton = objRAMenu.Controls.Add(Type:=MsoControlType.msoControlButton)
            With RARunCommandBarButton
                .Caption = "Run Analysis"
                .Style = MsoButtonStyle.msoButtonCaption
                .Tag = "Resource Allocator Run Analysis"
                .OnAction = "!<ME4XL.Connect>"
                .Visible = True
                If (model = Licensing.MenuModel.All) Or (model = Licensing.MenuModel.ReAlloc) Then
                    .Enabled = True
                Else
                    .Enabled = False
                End If
            End With


            RATutorialCommandBarButton = objRAMenu.Controls.Add(Type:=MsoControlType.msoControlButton)
            With RATutorialCommandBarButton
                .BeginGroup = True
                .Caption = "Resource Allocation Tutorial (PDF)"
                .Style = MsoButtonStyle.msoButtonIconAndCaption
                .FaceId = TutorialID
                .Tag = "Resource Allocator Tutorial (PDF)"
                .OnAction = "!<ME4XL.Connect>"
                .Visible = True
                .Enabled = True
            End With
#If TRACE Then
            Trace.WriteLine("   OnStartupComplete:  wrote ReAllocator")
            Trace.Flush()
#End If

            '-- CLUSTERING MENU ----------------------------------------------------------------------------------------------------

            clustTmplCommandBarButton = objClustMenu.Controls.Add(Type:=MsoControlType.msoControlButton)
            ' In the segmentation submenu, one model value, Segmentation, gates three buttons: Run
            ' Segmentation, Run Classification and the latent class entry.
            With clustTmplCommandBarButton
                .Caption = "Create Template"
                .Style = MsoButtonStyle.msoButtonCaption
                .Tag = "Create Segmentation/Targeting Template"
                .OnAction = "!<ME4XL.Connect>"
                .Visible = True

                .Enabled = True
            End With
            clustRunCommandBarButton = objClustMenu.Controls.Add(Type:=MsoControlType.msoControlButton)
            With clustRunCommandBarButton
                .Caption = "Run Segmentation"
                .Style = MsoButtonStyle.msoButtonCaption
                .Tag = "Run Segmentation/Targeting"
                .OnAction = "!<ME4XL.Connect>"
                .Visible = True
                If (model = Licensing.MenuModel.All) Or (model = Licensing.MenuModel.Segmentation) Then
                    .Enabled = True
                Else
                    .Enabled = False
                End If
            End With
            clustClassifyCommandBarButton = objClustMenu.Controls.Add(Type:=MsoControlType.msoControlButton)

            With clustClassifyCommandBarButton
                .Caption = "Run Classification"
                .Style = MsoButtonStyle.msoButtonCaption
                .Tag = "Run Classification"
                .OnAction = "!<ME4XL.Connect>"
                .Visible = True
                If (model = Licensing.MenuModel.All) Or (model = Licensing.MenuModel.Segmentation) Then
                    .Enabled = True
                Else
                    .Enabled = False
                End If
            End With


            clustTutorialCommandBarButton = objClustMenu.Controls.Add(Type:=MsoControlType.msoControlButton)
            With clustTutorialCommandBarButton
                .BeginGroup = True
                .Caption = "Segmentation and Classification Tutorial (PDF)"
                .Style = MsoButtonStyle.msoButtonIconAndCaption
                .FaceId = TutorialID
                .Tag = "Cluster Tutorial (PDF)"
                .OnAction = "!<ME4XL.Connect>"
                .Visible = True
            End With
            ' The latent class entry is added after the tutorial and starts its own group, so it
            ' appears below the tutorial behind a separator rather than with the other run
            ' buttons.
            clustLatentCommandBarButton = objClustMenu.Controls.Add(Type:=MsoControlType.msoControlButton)
            With clustLatentCommandBarButton
                .BeginGroup = True
                .Caption = "Run Latent Class (advanced)"
                .Style = MsoButtonStyle.msoButtonCaption

                .Tag = "Run Latent Class (advanced)"
                .OnAction = "!<ME4XL.Connect>"
                .Visible = True
                If (model = Licensing.MenuModel.All) Or (model = Licensing.MenuModel.Segmentation) Then
                    .Enabled = True
                Else
                    .Enabled = False
                End If
            End With
#If TRACE Then
            Trace.WriteLine("   OnStartupComplete:  wrote Cluster")
            Trace.Flush()
#End If

            '-- ONLINE DOCUMENTATION  MENUS --------------------------------------------------------------------------------------------------------------------------------

            gettingStartedCommandBarButton = objMainMktgMenu.Controls.Add(Type:=MsoControlType.msoControlButton)
            ' The buttons from here on are added directly to the main popup after all submenus, so
            ' they appear below them. BeginGroup separates them from the submenu list.
            With gettingStartedCommandBarButton
                .BeginGroup = True
                .Caption = "Getting Started (PDF)"
                .Style = MsoButtonStyle.msoButtonIconAndCaption
                .FaceId = TutorialID
                .Tag = "Getting Started (PDF)"
                .OnAction = "!<ME4XL.Connect>"
                .Visible = True
            End With

            dolphinHelpCommandBarButton = objMainMktgMenu.Controls.Add(Type:=MsoControlType.msoControlButton)
            With dolphinHelpCommandBarButton
                .Caption = "Marketing Engineering for Excel Help"
                .Style = MsoButtonStyle.msoButtonIconAndCaption
                .FaceId = 984
                .Tag = "Help with Marketing Engineering for Excel"
                .OnAction = "!<ME4XL.Connect>"
                .Visible = True
            End With

            mexlBuyPurchaseButton = objMainMktgMenu.Controls.Add(Type:=MsoControlType.msoControlButton)
            With mexlBuyPurchaseButton
                ' Buy / Activate and the two About entries are not gated on model, so they stay
                ' reachable when the license gives None. That lets a user without an activated
                ' license still reach purchase and activation.
                .Caption = "Buy / Activate"
                .Style = MsoButtonStyle.msoButtonCaption
                .Tag = "Buy / Activate"
                .OnAction = "!<ME4XL.Connect>"
                .Visible = True
            End With
            mexlAboutButton = objMainMktgMenu.Controls.Add(Type:=MsoControlType.msoControlButton)
            With mexlAboutButton
                .Caption = "About Marketing Engineering for Excel"
                .Style = MsoButtonStyle.msoButtonCaption
                .Tag = "About Marketing Engineering for Excel"
                .OnAction = "!<ME4XL.Connect>"
                .Visible = True
            End With
            valraRoAboutButton = objMainMktgMenu.Controls.Add(Type:=MsoControlType.msoControlButton)
            With valraRoAboutButton
                .Caption = "About ValraRo"
                .Style = MsoButtonStyle.msoButtonCaption
                .Tag = "About ValraRo"
                .OnAction = "!<ME4XL.Connect>"
                .Visible = True
            End With

        Catch m_ex As Exception
            ' Only the trace gets the failure. Controls added before the exception stay on the
            ' menu bar, and the Temporary setting above keeps them there.
            Trace.WriteLine("Error before menu could be completed.")
            Trace.WriteLine(m_ex.ToString)
            Trace.WriteLine(m_ex.StackTrace)
            Trace.Flush()
        End Try

#If TRACE Then

        ' Traced on the normal path and also after the catch above, so this message alone does not
        ' show that the menu was completed.
        Trace.WriteLine("   OnStartupComplete:  leaving")
        Trace.Flush()
#End If

    End Sub


End Class
