''' <summary>
''' An About dialog that shows the assembly version, the operating system and runtime versions, and
''' the state of the client and trial licenses held by a shared Licensing object. It also enables or
''' disables the activate, buy and deactivate buttons and can switch the application menus on.
''' UpdateDolphinInfo rebuilds all of this, and every time the license may change it runs again: on
''' load, after online or manual activation, after purchase, after deactivation and after refresh.
''' The shared license object has to be supplied before the dialog loads. A typed key sequence is
''' tracked across KeyPress events.
''' </summary>
Public Class frmAboutMEXL
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared license wrapper that holds the client license, the trial license, the file paths and
    ''' the application menu hooks. Every read in UpdateDolphinInfo and every button handler goes
    ''' through it.
    ''' </summary>
    Public m_license As Licensing
    ''' <summary>
    ''' Days remaining, read in OnLoad. It wins over m_hoursLeft whenever it is positive.
    ''' </summary>
    Public m_daysLeft As Integer
    ''' <summary>
    ''' Hours remaining, shown only when m_daysLeft is zero or negative and this is positive.
    ''' </summary>
    Public m_hoursLeft As Integer

    ''' <summary>
    ''' Leaves m_license unset, so each guarded block in UpdateDolphinInfo that reads it ends up in
    ''' its own Catch and only writes a trace line.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Keeps the caller's Licensing object so this dialog and its caller act on the same license
    ''' state.
    ''' </summary>
    Public Sub New(ByRef myLicense As Licensing)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        m_license = myLicense
        m_daysLeft = 0
    End Sub

#Region "Licensing"
    ''' <summary>
    ''' Builds the version and license text, reloads the license, sets the button states, and
    ''' enables the menus when either license is valid. Each stage has its own Try, so a failure
    ''' only logs a trace code and the later stages still run. The text keeps whatever was appended
    ''' before the failure.
    ''' </summary>
    Private Sub UpdateDolphinInfo()
        Dim ALicensed As Boolean

        'Get version number
        Dim strAbout As String = ""
        Dim myName As Reflection.AssemblyName
        ' Reads the executing assembly name, including its version. If this fails, myName stays
        ' unset and the text block below falls into its own Catch.
        Try
            Trace.WriteLine("AMEL:UDI00100")
            Trace.Flush()
            Dim myAssembly As Reflection.Assembly = _
                Reflection.Assembly.GetExecutingAssembly()
            Trace.WriteLine("AMEL:UDI00102")
            Trace.Flush()

            myName = myAssembly.GetName(True)
            Trace.WriteLine("AMEL:UDI00104")
            Trace.Flush()
            Trace.WriteLine(myName.FullName)
            Trace.WriteLine("AMEL:UDI00106")
            Trace.Flush()
            Trace.WriteLine(myName.Version.ToString)
            Trace.WriteLine("AMEL:UDI00108")
            Trace.Flush()
        Catch ex As Exception
            Trace.WriteLine("AMEL:UDI00105")
            Trace.Flush()
        End Try
        Trace.WriteLine("AMEL:UDI00110")
        Trace.Flush()
        Try
            'Build the dialog box text:
            strAbout = "Marketing Engineering for Excel™ version " & myName.Version.Major & "." & myName.Version.Minor
            Trace.WriteLine("AMEL:UDI00112")
            Trace.Flush()
            strAbout = strAbout & vbCrLf & "Build " & myName.Version.Build
            Trace.WriteLine("AMEL:UDI00114")
            Trace.Flush()
            strAbout = strAbout & "  Revision " & myName.Version.Revision
            Trace.WriteLine("AMEL:UDI00116")
            Trace.Flush()
            If m_license.m_license.IsTrial Then
                strAbout = strAbout & vbCrLf & "Trial."
            End If

            'Determine license or trial product status
            If m_license.m_license.EffectiveEndDate < DateTime.Now.AddYears(-1000) Then
                'No license
                If m_license.m_trialLicense.EffectiveStartDate < DateTime.Now And m_license.m_trialLicense.EffectiveEndDate < DateTime.Now Then
                    'Expired trial.
                    strAbout = strAbout & vbCrLf & "License Status:  Trial license Expired."
                Else
                    strAbout = strAbout & vbCrLf & "License status:  Trial license active."
                End If
                strAbout = strAbout & vbCrLf & "Trial Start Date: " & m_license.m_trialLicense.EffectiveStartDate.ToString("f")
                strAbout = strAbout & vbCrLf & "Trial End Date: " & m_license.m_trialLicense.EffectiveEndDate.ToString("f")
            Else
                ' Active means now lies strictly between start and end. A start in the future
                ' means not yet active, and anything else, such as an end already passed, means
                ' expired.
                If m_license.m_license.EffectiveEndDate > DateTime.Now AndAlso m_license.m_license.EffectiveStartDate < DateTime.Now Then
                    'User has client license and license is active:
                    strAbout = strAbout & vbCrLf & "License status:  Active."
                ElseIf m_license.m_license.EffectiveStartDate > DateTime.Now Then
                    strAbout = strAbout & vbCrLf & "License status:  Not yet active."
                Else
                    strAbout = strAbout & vbCrLf & "License status:  Expired."
                End If
                strAbout = strAbout & vbCrLf & "Effective Start Date: " & m_license.m_license.EffectiveStartDate.ToString("f")
                strAbout = strAbout & vbCrLf & "Effective End Date: " & m_license.m_license.EffectiveEndDate.ToString("f")
                strAbout = strAbout & vbCrLf & "LicenseID:  " & m_license.m_license.LicenseID
            End If
        Catch ex2 As Exception
            Trace.WriteLine("AMEL:UDI00119ex:  " & ex2.Message)
            Trace.Flush()
        End Try
        Try
            ' The text above was built from the license state before this reload. Every later
            ' block reads the reloaded state.
            m_license.ReloadLicense()
            Trace.WriteLine("AMEL:UDI00120")
            Trace.Flush()
        Catch ex As Exception
            Trace.WriteLine("AMEL:UDI00120ex:  " & ex.Message)
            Trace.Flush()
        End Try

        'In "ALicensed", store the information about all things like 
        'whether it's okay to do "Activate Online" etc.
        'At the same time, update the OK button to "Activate online" or "Deactivate nodes" 
        'or whatever.                                

        Trace.WriteLine("AMEL:UDI00150")
        Trace.Flush()
        Try
            ' A LicenseID of 0 is treated like an inactive license: ALicensed becomes True, which
            ' later enables the activate and buy buttons. An active numbered license leaves
            ' ALicensed False.
            If m_license.m_license.LicenseID = 0 Then
                Trace.WriteLine("AMEL:UDI00151")
                Trace.Flush()
                ALicensed = True
            Else
                Trace.WriteLine("AMEL:UDI00152")
                Trace.Flush()
                If m_license.m_license.EffectiveEndDate > DateTime.Now AndAlso m_license.m_license.EffectiveStartDate < DateTime.Now Then
                    Trace.WriteLine("AMEL:UDI00153A")
                    Trace.Flush()
                    'User has single seat license, and it must be activated prior
                    '   to running:
                    btnActivateManually.Enabled = False
                    btnActivateOnline.Enabled = False
                    btnDeactivate.Enabled = True
                Else
                    Trace.WriteLine("AMEL:UDI00153B")
                    Trace.Flush()
                    ALicensed = True
                End If
            End If
            Trace.WriteLine("AMEL:UDI00155")
            Trace.Flush()
        Catch ex3 As Exception
            Trace.WriteLine("AMEL:UDI00155ex:  " & ex3.Message)
            Trace.Flush()
        End Try

        ' Stays -1 in the trace output if the activation count cannot be read.
        Dim intNNodes As Integer = -1
        Try
            intNNodes = m_license.m_license.UserDefinedNumber4
            Trace.WriteLine("AMEL:UDI00160")
            Trace.Flush()
        Catch ex As Exception
            Trace.WriteLine("AMEL:UDI00160ex: " & ex.Message)
            Trace.Flush()
        End Try

        Try


            Trace.WriteLine("        ________ABOUT_________")
            Trace.Flush()
            'Build the dialog text:
            Trace.WriteLine(strAbout)
            Trace.WriteLine(intNNodes & " activations")
            Trace.WriteLine("Last validated " & m_license.m_license.SignatureDate.ToString("f"))
            Trace.Flush()
            Trace.WriteLine(m_license.m_license.ProductOption.OptionName)
            Trace.Flush()

            ' These lines are appended only if every property read in this block succeeds. A throw
            ' leaves the text box holding its previous content.
            strAbout = strAbout & vbCrLf & "License " & m_license.m_license.LicenseID & ", last validated " & m_license.m_license.SignatureDate.ToString("f")
            strAbout = strAbout & vbCrLf & m_license.m_license.Product.ProductName
            strAbout = strAbout & vbCrLf & m_license.m_license.ProductOption.OptionName
            strAbout = strAbout & vbCrLf & m_license.lblStatusText

            txtAboutDolphin.Text = strAbout
            Trace.WriteLine("AMEL:UDI00200: ")
            Trace.Flush()
        Catch ex As Exception
            Trace.WriteLine("AMEL:UDI00200ex: " & ex.Message)
            Trace.Flush()
        End Try

        'Activate menus correctly
        Trace.WriteLine("AMEL:UDI00300 ")
        Trace.Flush()
        Dim canUseMenu As Boolean = False
        Dim canUseMenu2 As Boolean = False
        Try
            ' Both validity checks are made separately so that a throw from one, which the trial
            ' check logs as somewhat expected, does not hide the result of the other.
            canUseMenu = m_license.m_license.IsValid()
            Trace.WriteLine("AMEL:UDI00310 ")
            Trace.Flush()
        Catch ex As Exception
            Trace.WriteLine("AMEL:UDI00310ex: " & ex.Message)
            Trace.Flush()
        End Try
        Try
            canUseMenu2 = m_license.m_trialLicense.IsValid()
            Trace.WriteLine("AMEL:UDI00320 ")
            Trace.Flush()
        Catch ex As Exception
            Trace.WriteLine("AMEL:UDI00320ex (somewhat expected): " & ex.Message)
            Trace.Flush()
        End Try
        Try
            ' This step only ever enables the menus. When neither license is valid they are left
            ' in whatever state they were already in.
            If canUseMenu Or canUseMenu2 Then
                Trace.WriteLine("AMEL:UDI00330  Found a valid license in About Marketing Engineering for Excel--enabling menus")
                If canUseMenu Then Trace.WriteLine("AMEL:UDI00331  Client license is valid until " + m_license.m_license.EffectiveEndDate.ToString("f"))
                If canUseMenu2 Then Trace.WriteLine("AMEL:UDI00332  Trial license is valid until " + m_license.m_trialLicense.EffectiveEndDate.ToString("f"))
                Trace.WriteLine("AMEL:UDI00340 ")
                Trace.Flush()
                m_license.appy.EnableMenus(Licensing.MenuModel.All)
                Trace.WriteLine("AMEL:UDI00350 ")
                Trace.Flush()
            End If
            Trace.WriteLine("AMEL:UDI00390 ")
            Trace.Flush()
        Catch ex As Exception
            Trace.WriteLine("AMEL:UDI00300ex: " & ex.Message)
            Trace.Flush()
        End Try

        Try
            Trace.WriteLine("AMEL:UDI00400 ")
            Trace.Flush()
            ' The button states set earlier are overridden here. Example: an active license with a
            ' count below 3 has ALicensed False, so activate and buy turn off and deactivate turns
            ' on. With 3 or more, activation is blocked and buy is enabled, and deactivate keeps
            ' its earlier state.
            If m_license.m_license.UserDefinedNumber4 < 3 Then
                Trace.WriteLine("AMEL:UDI00410A ")
                Trace.Flush()
                btnActivateOnline.Enabled = ALicensed
                Trace.WriteLine("AMEL:UDI00412A ")
                Trace.Flush()
                btnActivateManually.Enabled = ALicensed
                Trace.WriteLine("AMEL:UDI00414A ")
                Trace.Flush()
                btnBuyNow.Enabled = ALicensed
                Trace.WriteLine("AMEL:UDI00416A ")
                Trace.Flush()
                btnDeactivate.Enabled = Not ALicensed
                Trace.WriteLine("AMEL:UDI00420A ")
                Trace.Flush()

            Else
                Trace.WriteLine("AMEL:UDI00410B ")
                Trace.Flush()

                btnActivateOnline.Enabled = False
                Trace.WriteLine("AMEL:UDI00413B ")
                Trace.Flush()
                btnActivateManually.Enabled = False
                Trace.WriteLine("AMEL:UDI00416B ")
                Trace.Flush()
                btnBuyNow.Enabled = True
                Trace.WriteLine("AMEL:UDI00420B ")
                Trace.Flush()
            End If
            Trace.WriteLine("AMEL:UDI00490 ")
            Trace.Flush()
        Catch ex As Exception
            Trace.WriteLine("AMEL:UDI00400ex: " & ex.Message)
            Trace.Flush()
        End Try
        Trace.WriteLine("AMEL:UDI00900 ")
        Trace.Flush()
    End Sub

    ''' <summary>
    ''' Fills in the static link targets and the OS and CLR version text, and resets the key
    ''' sequence position. It then runs the full license refresh before the remaining-time label is
    ''' decided.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        LinkURL.Links(0).LinkData = "http://www.analyticsvendor.example/"
        LinkEmail.Links(0).LinkData = "mailto:support@analyticsvendor.example?subject=About Marketing Engineering for Excel"
        LinkURL.Text = "http://www.analyticsvendor.example/"
        LinkEmail.Text = "or email us at support@analyticsvendor.example"

        lblTop.Text = "Marketing Engineering for Excel is the product of decades of research and field testing in the science of marketing analytics.  Please visit our website shown below for a complete understanding of the underlying concepts and principles.  The text book cited below will provide a general understanding of the concepts of Marketing Engineering."
        linkBook.Links(0).LinkData = "http://www.analyticsvendor.example/products/books"

        Dim strAbout As String = "Operating system version " & System.Environment.OSVersion.ToString
        strAbout = strAbout & ".  " & vbCrLf & "CLR version " & System.Environment.Version.ToString
        txtAboutOS.Text = strAbout

        scount = 0

        UpdateDolphinInfo()

        ' If neither count is positive, the label keeps its designer text and visibility.
        If m_daysLeft > 0 Then
            lblDaysLeft.Text = String.Format("{0} Days Left", m_daysLeft)
            lblDaysLeft.Visible = True
        ElseIf m_hoursLeft > 0 Then
            lblDaysLeft.Text = String.Format("{0} Hours Left", m_hoursLeft)
            lblDaysLeft.Visible = True
        End If


    End Sub
    ''' <summary>
    ''' Opens the link target held in LinkData. Any failure to start it is ignored.
    ''' </summary>
    Private Sub linkBook_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkBook.LinkClicked
        Dim target As String = CType(e.Link.LinkData, String)
        ' Open the URL in a browser.
        Try
            Process.Start(target)
        Catch ex As Exception

        End Try
    End Sub
#Region "Button definitions"
    ''' <summary>
    ''' Runs online activation and then redraws the dialog so the text and buttons match the new
    ''' license state.
    ''' </summary>
    Private Sub btnActivateOnline_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnActivateOnline.Click
        m_license.ActivateOnline()
        UpdateDolphinInfo()
    End Sub

    ''' <summary>
    ''' Runs manual activation and then redraws the dialog from the resulting license state.
    ''' </summary>
    Private Sub btnActivateManually_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnActivateManually.Click
        m_license.ActivateManually()
        UpdateDolphinInfo()
    End Sub

    ''' <summary>
    ''' Opens the website target stored in OnLoad. Failures are ignored.
    ''' </summary>
    Private Sub LinkURL_LinkClicked1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkURL.LinkClicked
        ' Determine which link was clicked within the LinkLabel.
        Dim target As String = CType(e.Link.LinkData, String)
        ' Open the URL in a browser.
        Try
            Process.Start(target)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Starts the mail target stored in OnLoad. Failures are ignored.
    ''' </summary>
    Private Sub LinkEmail_LinkClicked1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkEmail.LinkClicked
        ' Determine which link was clicked within the LinkLabel.
        Dim target As String = CType(e.Link.LinkData, String)

        ' Open the URL in a browser.
        Try
            Process.Start(target)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows the purchase dialog and then rebuilds the license display, in case a purchase changed
    ''' the license.
    ''' </summary>
    Private Sub btnBuyNow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBuyNow.Click
        Purchase.ShowBuyDialog(0)
        UpdateDolphinInfo()
    End Sub
    ''' <summary>
    ''' The expected key sequence, compared one character at a time by the KeyPress handler.
    ''' </summary>
    Dim secret As String = "2342446"
    ''' <summary>
    ''' Index of the next expected character in secret. OnLoad resets it to 0.
    ''' </summary>
    Private scount As Integer = 0
    ''' <summary>
    ''' Each matching key moves the index forward one position, and a full match resets it to 0. A
    ''' wrong key also resets it to 0 without checking that key against the first character, so the
    ''' sequence then starts again with the next key.
    ''' </summary>
    Private Sub frmAboutMEXL_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If e.KeyChar = secret(scount) Then
            scount += 1
            Trace.WriteLine("AMEKP010" & scount)
            Trace.Flush()
            If scount = secret.Length Then
                Trace.WriteLine("AMEKP0200")
                Trace.Flush()

                scount = 0
            End If
        Else
            Trace.WriteLine("AMEKP0300")
            Trace.Flush()
            scount = 0
        End If
    End Sub
#End Region
#End Region

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
    End Sub


    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
    End Sub

    ''' <summary>
    ''' Acts only for a non-trial license. After a successful online deactivation, the trial object
    ''' is built from both file paths before the license file is deleted. Then an expired trial is
    ''' created and becomes the current license. Whether this succeeds or fails, the license is
    ''' reloaded and its status refreshed, and the dialog is always redrawn.
    ''' </summary>
    Private Sub btnDeactivate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeactivate.Click
        If Not m_license.m_license.IsTrial Then
            If m_license.m_license.DeactivateOnline Then
                m_license.m_trialLicense = New ME4XL.SWKTrialLicense(m_license.m_licenseFilePath, m_license.m_trialLicenseFilePath)
                System.IO.File.Delete(m_license.m_licenseFilePath)
                If m_license.m_trialLicense.CreateExpiredTrial() Then
                    m_license.m_currentLicense = m_license.m_trialLicense
                    MessageBox.Show("The license has been deactivated successfully.", "License Deactivation", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Turns the menus off, since the current license is now an expired trial.
                    m_license.appy.DisableMenus()
                Else
                    MessageBox.Show("The license was not deactivated.  Error: (" & m_license.m_license.LastError.ErrorNumber & ")" & m_license.m_license.LastError.ErrorString, "License Deactivation", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            Else
                MessageBox.Show("The license was not deactivated.  Error: (" & m_license.m_license.LastError.ErrorNumber & ")" & m_license.m_license.LastError.ErrorString, "License Deactivation", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
            m_license.ReloadLicense()
            m_license.RefreshLicenseStatus()
        End If
        UpdateDolphinInfo()
    End Sub

    ''' <summary>
    ''' Reloads the license from storage and refreshes its status before the dialog text and buttons
    ''' are rebuilt from it.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        m_license.ReloadLicense()
        m_license.RefreshLicenseStatus()
        UpdateDolphinInfo()
    End Sub
End Class
