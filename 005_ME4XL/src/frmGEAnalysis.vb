' Lets callers grey out the save-choice checkbox, and points the form's help at MExl.chm when it
' loads.
Option Explicit On
Option Strict On

Imports System


Public Class frmGEAnalysis

    Public WriteOnly Property DisableSavingChoice() As Boolean
        Set(ByVal bv As Boolean)
            chk_SaveChoice.Enabled = Not bv
        End Set
    End Property


    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        ' Set before MyBase.OnLoad so that Load event handlers already see the help file.
        Me.HelpProvider4Me.HelpNamespace = InstallInfo.GetPath(False) + "MExl.chm"
        MyBase.OnLoad(e)
    End Sub
End Class
