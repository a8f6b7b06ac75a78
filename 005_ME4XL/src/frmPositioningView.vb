' Dialog that traces and closes when the user clicks either preference radio button or the
' add-chart button, leaving CloseAction for the caller to read afterwards. Only the add-chart
' button sets CloseAction; radio clicks close without changing it, so it stays 0 unless set
' earlier. On load it points the help provider at a help file under the install path.
Imports ME4XL.InstallInfo
Imports System.Windows.Forms

Public Class frmPositioningView
    Inherits System.Windows.Forms.Form

    Enum ClosingType
        PreferenceTypeChanged = 1
        AddingNewChart = 2
    End Enum

    ''' <summary>
    ''' Read by the caller after the form closes; holds a ClosingType value as a plain Integer.
    ''' </summary>
    Public CloseAction As Integer

    Private Sub radioFirstChoice_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radioFirstChoice.CheckedChanged
        System.Diagnostics.Trace.WriteLine("          frmPositioningView: FirstChoice changed")
        System.Diagnostics.Trace.Flush()
    End Sub

    Private Sub radioShare_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radioShare.CheckedChanged
        System.Diagnostics.Trace.WriteLine("          frmPositioningView: Share of Preference changed")
        System.Diagnostics.Trace.Flush()
    End Sub

    ''' <summary>
    ''' Click, unlike CheckedChanged, closes the form, so choosing a radio button ends the dialog.
    ''' </summary>
    Private Sub radioFirstChoice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radioFirstChoice.Click
        System.Diagnostics.Trace.WriteLine("          frmPositioningView: FirstChoice clicked")
        System.Diagnostics.Trace.Flush()
        Me.Close()
    End Sub

    Private Sub radioShare_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radioShare.Click
        System.Diagnostics.Trace.WriteLine("          frmPositioningView: Share of Preference clicked")
        System.Diagnostics.Trace.Flush()
        Me.Close()
    End Sub

    Private Sub btnAddChart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddChart.Click
        System.Diagnostics.Trace.WriteLine("          frmPositioningView: Adding Chart")
        System.Diagnostics.Trace.Flush()
        Me.CloseAction = ClosingType.AddingNewChart
        Me.Close()
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        Try
            Dim InstallInfo As New InstallInfo()
            ' A failure to build the path is only traced, so the form still loads without help.
            Me.HelpProvider4Me.HelpNamespace = InstallInfo.GetPath(False) & "MExl.chm"
        Catch ex As Exception
#If TRACE Then
            System.Diagnostics.Trace.WriteLine(ex.ToString)
            System.Diagnostics.Trace.WriteLine(ex.StackTrace)
            System.Diagnostics.Trace.Flush()
#End If
        End Try

        System.Diagnostics.Trace.WriteLine("          frmPositioningView: Set help path")
        System.Diagnostics.Trace.Flush()
        ' Base OnLoad raises Load after the help path is set.
        MyBase.OnLoad(e)

    End Sub
End Class
