''' <summary>
''' Lets the user activate a license by hand. The load handler shows the manual activation address
''' as a link, and clicking the link opens that address. Activate checks the typed License ID and
''' the pasted code, then passes them to the license object. After a reported success, the main
''' licensing object is reloaded, and its license decides which message appears. The form closes
''' after any reported success and stays open after a failure.
''' </summary>
Public Class SWKfrmActivateManually
    Private m_MainLicensing As Object 'Licensing here, or 006's own Licensing; its members are called late-bound
    Private m_license As SWKClientLicense
    Public Sub New(ByVal myLicensing As Object, ByVal license As SWKClientLicense)
        m_MainLicensing = myLicensing
        m_license = license

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Opens the manual activation page, where the user gets the activation code for this license.
    ''' </summary>
    Private Sub lnkActivationUrl_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkActivationUrl.LinkClicked
        ' Open the URL in a browser.
        Try
            ' Any failure, such as nothing being able to open the address, is only traced, so the
            ' user sees no message.
            Process.Start(lnkActivationUrl.Text)
        Catch ex As Exception
            Trace.WriteLine("SWKFAM-LAU00100: " & ex.Message)
            Trace.Flush()
        End Try
    End Sub
    Private Sub btnActivate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnActivate.Click
        Dim iLicenseID As Integer = 0
        ' Only the code is trimmed; the License ID is checked as typed.
        Dim sActivationCode As String = txtActivationCode.Text.Trim()
        Dim bSuccess As Boolean = False
        Trace.WriteLine("SWKFAM-BAC00100")
        Trace.Flush()
        ' The empty check comes first so that a blank ID gets its own message instead of the "only
        ' numbers" one.
        If "" = txtLicenseID.Text Then
            MessageBox.Show("Please enter a License ID.", "Activation", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtLicenseID.Focus()
            Exit Sub
        End If
        ' For example, "12a" fails here and shows the message, while "42" sets iLicenseID to 42.
        If Integer.TryParse(txtLicenseID.Text, iLicenseID) = False Then
            MessageBox.Show("The License ID may only contain numbers.  " & txtLicenseID.Text & " is not a valid license ID.", "Activation", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtLicenseID.Focus()
            Exit Sub
        End If
        If "" = sActivationCode Then
            MessageBox.Show("Please paste the activation code from the activation page.", "Activation", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtActivationCode.Focus()
            Exit Sub
        End If
        Trace.WriteLine("SWKFAM-BAC00150: License ID is " & iLicenseID)
        Trace.Flush()
        bSuccess = m_license.ActivateManually(iLicenseID, sActivationCode)
        If True = bSuccess Then
            Trace.WriteLine("SWKFAM-BAC00200")
            Trace.Flush()
            ' The local license object reported success, but the outcome is judged on the main
            ' licensing object's license after reload. So a true return can still end in the
            ' denial message.
            m_MainLicensing.ReloadLicense()
            ' All three must hold: the start date has passed, the end date is still ahead and the
            ' ID is above zero.
            If m_MainLicensing.m_license.EffectiveStartDate < Date.Now And m_MainLicensing.m_license.EffectiveEndDate > Date.Now And m_MainLicensing.m_license.LicenseID > 0 Then
                MessageBox.Show("Activation Successful!", "Activation", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("Activation server denied this activation.", "Activation", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            Me.Close()
        Else
            Trace.WriteLine("SWKFAM-BAC00300: " & m_license.LastError.ToString())
            Trace.Flush()
            ' The form stays open so the user can correct the input and retry.
            MessageBox.Show("The license was not activated.  Error: (" & m_license.LastError.ErrorNumber & ")" & m_license.LastError.ErrorString, "Activation", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    Private Sub SWKfrmActivateManually_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The link's text is both what is shown and what LinkClicked opens.
        lnkActivationUrl.Text = My.MySettings.Default.ManualActivationUrl
        txtLicenseID.Focus()
    End Sub
End Class
