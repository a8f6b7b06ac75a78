Imports System.Windows.Forms
Imports System.IO

Module Main

    <STAThread()> _
    Sub Main(ByVal args() As String)

        Dim appLicensing As Licensing = New Licensing()

        ' The trial license is built from file paths held by the Licensing instance.
        appLicensing.m_trialLicense = New SWKTrialLicense(appLicensing.m_licenseFilePath, appLicensing.m_trialLicenseFilePath)
        ' A fresh trial starts only when no trial file exists yet; an existing one is left as it
        ' is.
        If File.Exists(appLicensing.m_trialLicenseFilePath) = False Then
            appLicensing.m_trialLicense.CreateFreshTrial()
        End If

    End Sub

End Module
