Imports System.Reflection
Imports Microsoft.Office.Core
Imports Extensibility
Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>
''' Loads the add-in on the host's stand-in as the host does (OnConnection, which runs the licence
''' check and builds the menu) and clicks its menu buttons. The licence stays in force, so a gated
''' button is disabled: a test raises that button's Click handler directly.
''' </summary>
Public Class AddInHost
    Public ReadOnly App As New Excel.Application()
    Public ReadOnly Connect As New ME4XL.Connect()
    Public Const MenuName As String = "ME" & ChrW(9658) & "XL"

    ''' <summary>Loads the add-in; the About dialog the licence check opens at every start is closed.</summary>
    Public Sub New(ByVal ui As UiDriver)
        SeedInstallation()
        ui.Answer(Of ME4XL.frmAboutMEXL)(Sub(f) f.Close())
        Dim custom As Array = New Object() {}
        CType(Connect, IDTExtensibility2).OnConnection(App, ext_ConnectMode.ext_cm_AfterStartup, Nothing, custom)
    End Sub

    Public ReadOnly Property Menu As CommandBarPopup
        Get
            Return CType(App.CommandBars.ActiveMenuBar.Controls(MenuName), CommandBarPopup)
        End Get
    End Property

    ''' <summary>The button a Click handler of Connect is wired to (the handler's name less "_Click").</summary>
    Public Function Button(ByVal handler As String) As CommandBarButton
        Dim field = handler.Substring(0, handler.Length - "_Click".Length)
        Return CType(GetType(ME4XL.Connect).GetProperty(field, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Connect), CommandBarButton)
    End Function

    ''' <summary>Raises the Click of the handler's button, as a click on an enabled menu item does.</summary>
    Public Sub Click(ByVal handler As String)
        GetType(ME4XL.Connect).GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Connect, New Object() {Button(handler), False})
    End Sub

    ''' <summary>The HKLM key that setup leaves: without it every start stops on the add-in's repair message.</summary>
    Public Shared Sub SeedInstallation()
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey(ME4XL.InstallInfo.GetRegPath).Close()
    End Sub

    ''' <summary>Turns the tutorial reminder off (value "all"), or on again (Nothing).</summary>
    Public Shared Sub TutorialReminders(ByVal value As String)
        Using key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(ME4XL.InstallInfo.GetRegPath)
            If value Is Nothing Then key.DeleteValue("TutorialReminders", False) Else key.SetValue("TutorialReminders", value)
        End Using
    End Sub
End Class
