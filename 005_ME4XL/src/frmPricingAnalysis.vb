' Form whose help points at a file under the install path, with a save-choice box callers can
' disable.
Imports ME4XL.InstallInfo

Public Class frmPricingAnalysis
    Inherits System.Windows.Forms.Form

    Public WriteOnly Property DisableSavingChoice() As Boolean
        Set(ByVal Value As Boolean)
            ' True disables the check box; False enables it.
            Me.chkSaveChoice.Enabled = (Not Value)
        End Set
    End Property

    Private Sub FormAnalysis_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.HelpProvider4Me.HelpNamespace = GetPath(False) & "MExl.chm"
    End Sub
End Class
