' Part of a form that shows a message box explaining the study design range when its link is
' clicked, and sets the help file path when the form loads.
Imports System.Windows.Forms

Public Class frmGenDataCollTmpl

    Private Sub linkWhatIsThis_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkWhatIsThis.LinkClicked
        MsgBox("The Conjoint Study Design is a range of cells (a matrix), where the first column contains attribute names, and the following columns the levels for each of these attributes", MsgBoxStyle.Information, "Conjoint Analysis")
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        ' This runs before MyBase.OnLoad, so the help file path is already set when the base class
        ' raises the Load event.
        HelpProvider4Me.HelpNamespace = InstallInfo.GetPath(False) & "MExl.chm"
        MyBase.OnLoad(e)
    End Sub
End Class
