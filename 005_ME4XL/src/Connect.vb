' Connects the add-in to Excel through IDTExtensibility2 and owns its custom command bar menu: a
' main popup, one submenu per analysis family, and buttons for templates, runs, tutorials, help
' and purchase. Each button and popup is held in a field so later code can enable, disable or
' delete it. EnableMenus turns on the run buttons of one licensed model group or of all groups,
' and DisableMenus turns them off; both act only on buttons that have already been created.
' OnBeginShutdown removes the menu from the leaves upward and then sweeps leftover controls by
' caption. Two cdecl entry points of the native fixfold.dll are declared for use from Visual
' Basic.
Imports Microsoft.Office.Core
Imports Extensibility
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports System

<Guid("B22959E9-45FA-4AE1-A07E-A810B53F24B1"), _
ProgId("ME4XL.Connect")> _
Partial Public Class Connect
    Implements Extensibility.IDTExtensibility2


    Private Const TutorialID As Integer = 983

    Private Const LogBuildName As String = "ME4XL20 2.0.8 properBuyLink2"

    ''' <summary>
    ''' Holds the same GUID string as the Guid attribute on the class, so code that needs the class
    ''' id agrees with the COM registration.
    ''' </summary>
    Public Const ClassId As String = "B22959E9-45FA-4AE1-A07E-A810B53F24B1"
    Dim globalKillRightClickMenu As Boolean

    Dim tfl As System.Diagnostics.TextWriterTraceListener
    ''' <summary>
    ''' ChrW(9658) is the Unicode black right-pointing pointer, so the caption reads ME, an arrow,
    ''' then XL. Shutdown relies on this exact caption to find the top-level control on the active
    ''' menu bar.
    ''' </summary>
    Public Const menuName As String = "ME" + ChrW(9658) + "XL"
    Public Const prefConst As Integer = 1

    ''' <summary>
    ''' Buttons are declared WithEvents so handlers in the class can subscribe to their Click events
    ''' with Handles clauses. The same references are what DisableMenus, EnableMenus and
    ''' OnBeginShutdown act on, so they stay Nothing until the menus are built.
    ''' </summary>
    Private WithEvents BASSTmplCommandBarButton As Microsoft.Office.Core.CommandBarButton
    Private WithEvents BASSRunEstimatedAnalogyCommandBarButton As Microsoft.Office.Core.CommandBarButton
    Private WithEvents BASSRunEstimatedPastDataCommandBarButton As Microsoft.Office.Core.CommandBarButton
    Private WithEvents BASSRunAnalysisCommandBarButton As Microsoft.Office.Core.CommandBarButton
    Private WithEvents BassTutorialCommandBarButton As Microsoft.Office.Core.CommandBarButton
    Private WithEvents conjStudyDesignTmplButton As Microsoft.Office.Core.CommandBarButton
    Private WithEvents conjDataCollectTmplButton As Microsoft.Office.Core.CommandBarButton
    Private WithEvents conjEstPrefPartWorthsButton As Microsoft.Office.Core.CommandBarButton
    Private WithEvents conjGenAnalysisTmplButton As Microsoft.Office.Core.CommandBarButton
    Private WithEvents conjRunAnalysisButton As Microsoft.Office.Core.CommandBarButton
    Private WithEvents conjTutorialCommandBarButton As Microsoft.Office.Core.CommandBarButton
    Private WithEvents CLVTmplCommandBarButton As Microsoft.Office.Core.CommandBarButton
    Private WithEvents CLVRunCommandBarButton As Microsoft.Office.Core.CommandBarButton
    Private WithEvents CLVTutorialCommandBarButton As Microsoft.Office.Core.CommandBarButton
    Private WithEvents GERunCommandBarButton As Microsoft.Office.Core.CommandBarButton
    Private WithEvents GETmplCommandBarButton As Microsoft.Office.Core.CommandBarButton
    Private WithEvents GETutorialCommandBarButton As Microsoft.Office.Core.CommandBarButton
    Private WithEvents MNLRunCommandBarButton As Microsoft.Office.Core.CommandBarButton
    Private WithEvents MNLTmplCommandBarButton As Microsoft.Office.Core.CommandBarButton
    Private WithEvents MNLTutorialCommandBarButton As Microsoft.Office.Core.CommandBarButton
    Private WithEvents posRunCommandBarButton As Microsoft.Office.Core.CommandBarButton
    Private WithEvents posTmplCommandBarButton As Microsoft.Office.Core.CommandBarButton
    Private WithEvents posTutorialCommandBarButton As Microsoft.Office.Core.CommandBarButton
    Private WithEvents priceRunCommandBarButton As Microsoft.Office.Core.CommandBarButton
    Private WithEvents priceTmplCommandBarButton As Microsoft.Office.Core.CommandBarButton
    Private WithEvents priceTutorialCommandBarButton As Microsoft.Office.Core.CommandBarButton
    Private WithEvents RATmplCommandBarButton As Microsoft.Office.Core.CommandBarButton
    Private WithEvents RACalibrateCommandBarButton As Microsoft.Office.Core.CommandBarButton
    Private WithEvents RARunCommandBarButton As Microsoft.Office.Core.CommandBarButton
    Private WithEvents RATutorialCommandBarButton As Microsoft.Office.Core.CommandBarButton
    Private WithEvents clustRunCommandBarButton As Microsoft.Office.Core.CommandBarButton
    Private WithEvents clustClassifyCommandBarButton As Microsoft.Office.Core.CommandBarButton
    Private WithEvents clustTmplCommandBarButton As Microsoft.Office.Core.CommandBarButton
    Private WithEvents clustTutorialCommandBarButton As Microsoft.Office.Core.CommandBarButton
    Private WithEvents clustLatentCommandBarButton As Microsoft.Office.Core.CommandBarButton
    Private WithEvents helpCommandBarButton As Microsoft.Office.Core.CommandBarButton
    Private WithEvents mexlAboutButton As Microsoft.Office.Core.CommandBarButton
    Private WithEvents valraRoAboutButton As Microsoft.Office.Core.CommandBarButton
    Private WithEvents mexlBuyPurchaseButton As Microsoft.Office.Core.CommandBarButton
    Private WithEvents dolphinHelpCommandBarButton As Microsoft.Office.Core.CommandBarButton
    Private WithEvents gettingStartedCommandBarButton As Microsoft.Office.Core.CommandBarButton

    ''' <summary>
    ''' Popup references are kept so shutdown can delete each submenu and the main popup after their
    ''' buttons are gone.
    ''' </summary>
    Dim objMainMktgMenu As Microsoft.Office.Core.CommandBarPopup
    Dim objBassMenu As Microsoft.Office.Core.CommandBarPopup
    Dim objCLVMenu As Microsoft.Office.Core.CommandBarPopup
    Dim objConjMenu As Microsoft.Office.Core.CommandBarPopup
    Dim objGEMenu As Microsoft.Office.Core.CommandBarPopup
    Dim objMNLMenu As Microsoft.Office.Core.CommandBarPopup
    Dim objPosMenu As Microsoft.Office.Core.CommandBarPopup
    Dim objPriceMenu As Microsoft.Office.Core.CommandBarPopup
    Dim objRAMenu As Microsoft.Office.Core.CommandBarPopup
    Dim objClustMenu As Microsoft.Office.Core.CommandBarPopup


    ''' <summary>
    ''' Declared as Object, so calls such as CommandBars("Plot Area") are late-bound and resolved by
    ''' COM at run time rather than checked at compile time.
    ''' </summary>
    Dim applicationObject As Object
    Dim addInInstance As Object

    Dim globalBrands As Integer
    Dim mktSeries As Excel.Series
    ''' <summary>
    ''' Upper bounds of 1 in each dimension give a 2 by 2 array indexed 0 to 1.
    ''' </summary>
    Dim InnerProducts(1, 1) As Double
    Dim lfileLicense As Licensing

    Dim LFile1 As ME4XL.SKCLNET.LFile
    Dim LFile2 As ME4XL.SKCLNET.LFile

    Dim bDemo As Boolean
    Dim bDidStartup As Boolean
    Dim bAlertMarketShare2007 As Boolean = True



    ''' <summary>
    ''' The single As clause applies to all three names, so each of them is an Object.
    ''' </summary>
    Private poscharts, poscharts2, poscharts3 As Object
    ''' <summary>
    ''' An upper bound of 0 gives exactly one element, at index 0.
    ''' </summary>
    Public poschartArray(0) As Object
    ''' <summary>
    ''' Absolute default location of the compiled help file, fixed at the standard Program Files
    ''' folder.
    ''' </summary>
    Dim helpFile As String = "C:\Program Files\ValraRo, Inc\Marketing Engineering for Excel\MExl.chm"

    ''' <summary>
    ''' Index values from the Win32 API: SM_CXSCREEN and SM_CYSCREEN for GetSystemMetrics,
    ''' LOGPIXELSX and LOGPIXELSY for GetDeviceCaps. POINTS_PER_INCH is the typographic 72 points
    ''' per inch, so at 96 pixels per inch a 1920 pixel width equals 1920 * 72 / 96 = 1440 points.
    ''' </summary>
    Private Const SM_CXSCREEN As Integer = 0
    Private Const SM_CYSCREEN As Integer = 1
    Private Const POINTS_PER_INCH As Long = 72
    Private Const LOGPIXELSX As Integer = 88
    Private Const LOGPIXELSY As Integer = 90

    ''' <summary>
    ''' A ByRef Double passes the address of one Double. Passing the first element of an array hands
    ''' the native side the start of that array's contiguous storage, and the String is marshaled as
    ''' an ANSI character pointer by default.
    ''' </summary>
    <DllImport("fixfold.dll", EntryPoint:="FixTest", CallingConvention:=CallingConvention.Cdecl)> _
    Private Shared Function FixTest(ByVal i As Integer, ByVal mystr As String, ByRef pArr As Double) As Integer
    End Function

    ''' <summary>
    ''' Counts, iteration limit, tolerance and option codes go by value, and file and folder paths
    ''' go as strings. The four ByRef Double parameters give the native code addresses to write its
    ''' results into, so callers should pass the first element of arrays large enough for what it
    ''' writes.
    ''' </summary>
    <DllImport("fixfold.dll", EntryPoint:="FixFoldMain", CallingConvention:=CallingConvention.Cdecl)> _
    Private Shared Function FixFoldMain(ByVal PrefCount As Integer, ByVal BrandCount As Integer, ByVal dims As Integer, _
        ByVal iter As Integer, ByVal ftol As Double, ByVal data_type As Integer, _
        ByVal startoption As Integer, ByVal fs As Integer, ByVal idum As Integer, _
        ByVal infile As String, ByVal outfile As String, ByVal pointsfile As String, _
        ByVal tempdir As String, ByVal logfile As String, _
        ByVal stimuli_file As String, ByVal starting_positions As String, _
        ByRef pResults As Double, ByRef pDIndex As Double, _
        ByRef pRecoveryIndex As Double, ByRef pModelShares As Double) As Integer
    End Function

    ''' <summary>
    ''' Undoes the menu setup when Excel shuts the add-in down. Each stage has its own Try block, so
    ''' a button that was never created or is already gone does not stop the later stages.
    ''' </summary>
    Public Sub OnBeginShutdown(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnBeginShutdown
        Dim cmdBars As Object
        Dim done As Boolean = False

        ' Each pass deletes one control with this caption from the chart's Plot Area shortcut bar.
        ' Deleting repeatedly removes every duplicate, and the loop ends on the first exception,
        ' which is thrown once no such control is left.
        Do
            Try
                applicationObject.CommandBars("Plot Area").Controls("Help on this chart").Delete()
            Catch ex As Exception
                done = True
            End Try
        Loop Until done

        ' Buttons share one Try, so the first Delete that throws, for example on a Nothing field,
        ' skips the rest of this group.
        Try
            posRunCommandBarButton.Delete()
            posTmplCommandBarButton.Delete()
            posTutorialCommandBarButton.Delete()
            clustRunCommandBarButton.Delete()
            clustTmplCommandBarButton.Delete()
            clustTutorialCommandBarButton.Delete()
            clustClassifyCommandBarButton.Delete()
            clustLatentCommandBarButton.Delete()
            GERunCommandBarButton.Delete()
            GETmplCommandBarButton.Delete()
            GETutorialCommandBarButton.Delete()
            conjEstPrefPartWorthsButton.Delete()
            conjDataCollectTmplButton.Delete()
            conjStudyDesignTmplButton.Delete()
            conjGenAnalysisTmplButton.Delete()
            conjRunAnalysisButton.Delete()
            conjTutorialCommandBarButton.Delete()
            MNLRunCommandBarButton.Delete()
            MNLTmplCommandBarButton.Delete()
            MNLTutorialCommandBarButton.Delete()
            CLVRunCommandBarButton.Delete()
            CLVTmplCommandBarButton.Delete()
            CLVTutorialCommandBarButton.Delete()
            BASSRunAnalysisCommandBarButton.Delete()
            BASSRunEstimatedAnalogyCommandBarButton.Delete()
            BASSRunEstimatedPastDataCommandBarButton.Delete()
            BASSTmplCommandBarButton.Delete()
            BassTutorialCommandBarButton.Delete()
            RARunCommandBarButton.Delete()
            RACalibrateCommandBarButton.Delete()
            RATmplCommandBarButton.Delete()
            RATutorialCommandBarButton.Delete()
        Catch ex As Exception
        End Try

        ' Kept in its own Try so a failure in the model buttons above cannot prevent removing it.
        Try
            helpCommandBarButton.Delete()
        Catch ex As Exception
        End Try

        Try
            valraRoAboutButton.Delete()
            mexlAboutButton.Delete()
            gettingStartedCommandBarButton.Delete()
            mexlBuyPurchaseButton.Delete()
        Catch ex As Exception
        End Try

        ' Submenus are removed only after their buttons, and the main popup after the submenus.
        Try
            objClustMenu.Delete()
            objPosMenu.Delete()
            objPriceMenu.Delete()
            objGEMenu.Delete()
            objConjMenu.Delete()
            objMNLMenu.Delete()
            objCLVMenu.Delete()
            objBassMenu.Delete()
            objRAMenu.Delete()
        Catch ex As Exception
        End Try

        Try
            objMainMktgMenu.Delete()
        Catch ex As Exception
        End Try

        ' A final sweep by caption removes a top-level control named menuName from the active menu
        ' bar even when objMainMktgMenu was never set or its deletion failed.
        Try
            cmdBars = applicationObject.CommandBars
            cmdBars.ActiveMenuBar.Controls(menuName).Delete()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Required by IDTExtensibility2; nothing here reacts to other add-ins being loaded or
    ''' unloaded.
    ''' </summary>
    Public Sub OnAddInsUpdate(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnAddInsUpdate
    End Sub

    ''' <summary>
    ''' Greys out the run and analysis buttons of every model while leaving template, tutorial and
    ''' help buttons usable. It dereferences each field directly, so it must run after the menus are
    ''' built.
    ''' </summary>
    Public Sub DisableMenus()
        BASSRunAnalysisCommandBarButton.Enabled = False
        BASSRunEstimatedAnalogyCommandBarButton.Enabled = False
        BASSRunEstimatedPastDataCommandBarButton.Enabled = False
        CLVRunCommandBarButton.Enabled = False
        CLVRunCommandBarButton.Enabled = False
        conjDataCollectTmplButton.Enabled = False
        conjGenAnalysisTmplButton.Enabled = False
        conjEstPrefPartWorthsButton.Enabled = False
        conjRunAnalysisButton.Enabled = False
        MNLRunCommandBarButton.Enabled = False
        GERunCommandBarButton.Enabled = False
        posRunCommandBarButton.Enabled = False
        priceRunCommandBarButton.Enabled = False
        clustRunCommandBarButton.Enabled = False
        clustClassifyCommandBarButton.Enabled = False
        clustLatentCommandBarButton.Enabled = False
        RACalibrateCommandBarButton.Enabled = False
        RARunCommandBarButton.Enabled = False
    End Sub

    ''' <summary>
    ''' Enables the buttons of the group given by whichMenus, or of every group when it is All. For
    ''' example, CLV enables only CLVRunCommandBarButton, while Segmentation enables the three
    ''' clustering buttons.
    ''' </summary>
    Public Sub EnableMenus(ByVal whichMenus As Licensing.MenuModel)
        ' None leaves every button as it is.
        If whichMenus = Licensing.MenuModel.None Then Exit Sub
        ' These three checks return early when the menu has not been built yet, since the later
        ' assignments would otherwise throw on Nothing fields.
        If BASSRunAnalysisCommandBarButton Is Nothing Then Exit Sub
        If CLVRunCommandBarButton Is Nothing Then Exit Sub
        If conjRunAnalysisButton Is Nothing Then Exit Sub

        ' Both sides of this Or are Boolean comparisons, so the test is true for the matching
        ' group or for All.
        If whichMenus = Licensing.MenuModel.All Or whichMenus = Licensing.MenuModel.Bass Then
            BASSRunAnalysisCommandBarButton.Enabled = True
            BASSRunEstimatedAnalogyCommandBarButton.Enabled = True
            BASSRunEstimatedPastDataCommandBarButton.Enabled = True
        End If
        If whichMenus = Licensing.MenuModel.All Or whichMenus = Licensing.MenuModel.CLV Then
            CLVRunCommandBarButton.Enabled = True
        End If
        If whichMenus = Licensing.MenuModel.All Or whichMenus = Licensing.MenuModel.Conjoint Then
            conjStudyDesignTmplButton.Enabled = True
            conjDataCollectTmplButton.Enabled = True
            conjGenAnalysisTmplButton.Enabled = True
            conjEstPrefPartWorthsButton.Enabled = True
            conjRunAnalysisButton.Enabled = True
        End If
        If whichMenus = Licensing.MenuModel.All Or whichMenus = Licensing.MenuModel.CustomerChoice Then
            MNLRunCommandBarButton.Enabled = True
        End If
        If whichMenus = Licensing.MenuModel.All Or whichMenus = Licensing.MenuModel.GE Then
            GERunCommandBarButton.Enabled = True
        End If
        If whichMenus = Licensing.MenuModel.All Or whichMenus = Licensing.MenuModel.Positioning Then
            posRunCommandBarButton.Enabled = True
        End If
        If whichMenus = Licensing.MenuModel.All Or whichMenus = Licensing.MenuModel.Pricing Then
            priceRunCommandBarButton.Enabled = True
        End If
        If whichMenus = Licensing.MenuModel.All Or whichMenus = Licensing.MenuModel.Segmentation Then
            clustClassifyCommandBarButton.Enabled = True
            clustRunCommandBarButton.Enabled = True
            clustLatentCommandBarButton.Enabled = True
        End If
        If whichMenus = Licensing.MenuModel.All Or whichMenus = Licensing.MenuModel.ReAlloc Then
            RACalibrateCommandBarButton.Enabled = True
            RARunCommandBarButton.Enabled = True
        End If
    End Sub

End Class
