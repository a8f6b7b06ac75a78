''' <summary>
''' OK returns Yes, Previous returns No, Cancel returns Cancel.
''' </summary>
Public Class frmGenStudyDesignTmplWizExpert

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)

        'SET BASE LOCATION OF MANUAL TO LOOK FOR TOPIC UNDER
        HelpProvider4Me.HelpNamespace = ConjointLib.InstallInfo.GetPath(False) & "MExl.chm"
        MyBase.OnLoad(e)

    End Sub


End Class
