' Collects a license ID, password and email for online activation, using a license object to send
' the request and a late-bound licensing object to store the license path and reload the result.
' The activate handler checks the inputs in a fixed order and stops at the first failure, showing
' a message and focusing that field. A license ID that contains U is treated as a network license,
' and the user picks where its file is saved. Pressing Enter runs the same handler.
Imports System.Text.RegularExpressions

Public Class SWKfrmActivateOnline
    ''' <summary>
    ''' Being Object, a member this object lacks raises an exception only when the line using it
    ''' runs.
    ''' </summary>
    Private m_MainLicensing As Object 'Licensing here, or 006's own Licensing; its members are called late-bound
    Private m_license As SWKClientLicense
    ''' <summary>
    ''' Set only when a U-style ID is accepted, and it stays True even if the save dialog is
    ''' cancelled.
    ''' </summary>
    Private m_bNetwork As Boolean
    Public ReadOnly Property NetworkLicense() As Boolean
        Get
            Return m_bNetwork
        End Get
    End Property
    Public Sub New(ByVal myLicensing As Object, ByVal license As SWKClientLicense)
        m_MainLicensing = myLicensing
        m_license = license

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
    Private Function IsValidEmail(ByVal email As String) As Boolean
        If email = "" Then
            Return False
        End If
        If email.Contains("@") = False Then
            Return False
        End If
        If email.Contains(".") = False Then
            Return False
        End If
        Return True
    End Function
    Private Sub btnActivate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnActivate.Click
        Dim iLicenseID As Integer = 0
        Dim sPassword As String = txtPassword.Text
        Dim sLicenseID As String
        Dim bSuccess As Boolean = False
        ' Each trace line is flushed at once so the trail survives a later exception.
        Trace.WriteLine("SWKFAO-BAC00100")
        Trace.Flush()
        sLicenseID = txtLicenseID.Text
        If "" = sLicenseID Then
            MessageBox.Show("Please enter a License ID.", "Activation", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtLicenseID.Focus()
            Exit Sub
        End If
        ' The ID is kept only if exactly one character is not digits and the digits come first:
        ' U1234 matches 1234, which is one shorter than 5, so the ID becomes 1234. With 12U34 the
        ' match is 12, whose length 2 is not 4, so the ID is left as is and fails the numeric
        ' check below.
        If sLicenseID.ToUpper().Contains("U") Then
            Trace.WriteLine("SWKFAO-BAC00100-N-00100")
            Trace.Flush()
            Dim regMatch As Match
            Dim regexNumber As Regex = New Regex("[0-9]+")
            regMatch = regexNumber.Match(sLicenseID)
            If regMatch.Success Then
                Trace.WriteLine("SWKFAO-BAC00100-N-00200")
                Trace.Flush()
                If regMatch.Length() = sLicenseID.Length - 1 Then
                    sLicenseID = regMatch.ToString()
                    Trace.WriteLine("SWKFAO-BAC00100-N-00300:  " & sLicenseID)
                    Trace.Flush()
                    m_bNetwork = True
                    Dim myFile As frmLicenseSaveAs = New frmLicenseSaveAs()
                    ' The dialog starts at the current path; only OK stores the new path and
                    ' writes it to the registry, whose failure is only traced.
                    myFile.txtSavePath.Text = m_MainLicensing.m_licenseFilePath
                    Trace.WriteLine("SWKFAO-BAC00100-N-00400 " + m_MainLicensing.m_licenseFilePath)
                    Trace.Flush()
                    If myFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        Trace.WriteLine("SWKFAO-BAC00100-N-00500" & myFile.txtSavePath.Text)
                        Trace.Flush()
                        m_MainLicensing.m_licenseFilePath = myFile.txtSavePath.Text()
                        Trace.WriteLine("SWKFAO-BAC00100-N-00600")
                        Trace.Flush()
                        If True = m_MainLicensing.WriteLicensePathToRegistry() Then
                            Trace.WriteLine("SWKFAO-BAC00100-N-00700")
                            Trace.Flush()
                        Else
                            Trace.WriteLine("SWKFAO-BAC00100-N-00700 Failed")
                            Trace.Flush()
                        End If
                    Else
                        Trace.WriteLine("SWKFAO-BAC00100-N-00500 - Failed Dialog Box:  " & myFile.txtSavePath.Text)
                        Trace.Flush()
                    End If
                End If
            End If
        End If
        ' A U-style ID arrives here as plain digits; any other non-numeric ID is rejected.
        If Integer.TryParse(sLicenseID, iLicenseID) = False Then
            MessageBox.Show("The License ID may only contain numbers.  " & sLicenseID & " is not a valid license ID.", "Activation", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtLicenseID.Focus()
            Exit Sub
        End If
        If "" = txtPassword.Text Then
            MessageBox.Show("Please enter your password.", "Activation", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtPassword.Focus()
            Exit Sub
        End If
        ' Checked last; a valid address becomes the installation name before the activation call.
        If IsValidEmail(txtEmail.Text) Then
            m_license.InstallationName = txtEmail.Text
        Else
            MessageBox.Show("Please enter a valid email address.", "Activation", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtEmail.Focus()
            Exit Sub
        End If
        Trace.WriteLine("SWKFAO-BAC00150: License ID is " & iLicenseID)
        Trace.Flush()
        bSuccess = m_license.ActivateOnline(iLicenseID, sPassword)
        Trace.WriteLine("SWKFAO-BAC00160")
        Trace.Flush()
        If True = bSuccess Then
            Trace.WriteLine("SWKFAO-BAC00200")
            Trace.Flush()
            ' A successful call is not enough: after the reload, the start date must be in the
            ' past, the end date in the future and the ID positive. The form then closes either
            ' way, while a failed call leaves it open.
            m_MainLicensing.ReloadLicense()
            If m_MainLicensing.m_license.EffectiveStartDate < Date.Now And m_MainLicensing.m_license.EffectiveEndDate > Date.Now And m_MainLicensing.m_license.LicenseID > 0 Then
                MessageBox.Show("Activation Successful!", "Activation", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("Activation server denied this activation.", "Activation", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            Trace.WriteLine("SWKFAO-BAC00210")
            Trace.Flush()
            Me.Close()
        Else
            Trace.WriteLine("SWKFAO-BAC00300: " & m_license.LastError.ToString())
            Trace.Flush()
            MessageBox.Show("The license was not activated.  Error: (" & m_license.LastError.ErrorNumber & ")" & m_license.LastError.ErrorString, "Activation", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    Private Sub SWKfrmActivateOnline_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtLicenseID.Focus()
    End Sub

    ''' <summary>
    ''' Enter in the form or the license ID box runs the same checks as the button.
    ''' </summary>
    Private Sub frmActivateOnline_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If e.KeyChar = ControlChars.Cr Then
            btnActivate_Click(sender, e)
        End If
    End Sub

    Private Sub txtLicenseID_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtLicenseID.KeyPress
        If e.KeyChar = ControlChars.Cr Then
            btnActivate_Click(sender, e)
        End If
    End Sub
End Class
