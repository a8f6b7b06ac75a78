Imports System.Windows.Forms
Imports Microsoft.Office.Core
Imports Extensibility

Public Class ConnectTests

    <Fact>
    Public Sub OnConnectionBuildsTheMenuWithTheAnalysesLockedAndShutdownRemovesIt()
        Using ui As New UiDriver()
            Dim host As New AddInHost(ui)
            ' No answers are queued before the host loads, so zero pending shows the add-in's
            ' connection raised no dialog that waited on the driver.
            Assert.Equal(0, ui.Pending)
            Dim menu = host.Menu
            Dim popups = menu.Controls.Cast(Of CommandBarControl).OfType(Of CommandBarPopup).Select(Function(p) p.Caption).ToList()
            ' The add-in's menu holds nine submenus, one per analysis family; the caption check
            ' pins one of them by its full text.
            Assert.Equal(9, popups.Count)
            Assert.Contains("Segmentation and Classification", popups)
            Dim buttons = menu.Controls.Cast(Of CommandBarControl).OfType(Of CommandBarPopup).SelectMany(Function(p) p.Controls.Cast(Of CommandBarButton)).ToList()
            ' No licence: every Create Template and tutorial stays enabled, each analysis is disabled.
            Assert.All(buttons.Where(Function(b) b.Caption = "Create Template" OrElse b.Caption.Contains("Study Design") OrElse b.Caption.Contains("Tutorial")), Sub(b) Assert.True(b.Enabled, b.Caption))
            ' Every button outside the kept-enabled group counts here, so adding or removing an
            ' analysis submenu changes this seventeen.
            Assert.Equal(17, buttons.Where(Function(b) Not b.Enabled).Count())
            Assert.True(host.Button("mexlBuyPurchaseButton_Click").Enabled)

            ' The IDTExtensibility2 shutdown calls take their custom argument by reference as an
            ' Array, so an empty array in an Array variable is passed.
            Dim custom As Array = New Object() {}
            CType(host.Connect, IDTExtensibility2).OnBeginShutdown(custom)
            CType(host.Connect, IDTExtensibility2).OnDisconnection(ext_DisconnectMode.ext_dm_HostShutdown, custom)
            ' Once the shutdown calls have removed the menu, looking it up by caption on the
            ' active menu bar throws, and any exception counts as proof of removal.
            Assert.ThrowsAny(Of Exception)(Function() host.App.CommandBars.ActiveMenuBar.Controls(AddInHost.MenuName))
        End Using
    End Sub

End Class
