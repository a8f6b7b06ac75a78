''' <summary>
''' Next returns Yes, Cancel returns Cancel; rbUseWizard starts checked.
''' </summary>
Public Class frmGenStudyDesignTmplWizStart

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)

        'SET BASE LOCATION OF MANUAL TO LOOK FOR TOPIC UNDER
        HelpProvider4Me.HelpNamespace = ConjointLib.InstallInfo.GetPath(False) & "MExl.chm"
        MyBase.OnLoad(e)

    End Sub


End Class
