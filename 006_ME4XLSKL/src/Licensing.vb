Imports System.Text
Imports System.Security.Cryptography
Imports Microsoft.Win32

Public Class Licensing

#Region "  Properties  "

    Public appy As Object

    Public Const DefaultHash As String = "Commercial Demo Code"
    Protected Friend Const m_myProductId As Integer = 0

    Public m_licenseFilePath As String
    Public m_trialLicenseFilePath As String

    ' Every customer has a license file. It is either trial or it's a paid-up license.
    Protected Friend Const m_myClientKey As String = "YOUR_CLIENT_KEY"

    Protected Friend Const m_myServerKey As String = "YOUR_SERVER_KEY"

    Private Shared ReadOnly key As Byte() = {&H1, &H2, &H3, &H4, &H5, &H6, &H7, &H8, &H9, &HA, &HB, &HC, &HD, &HE, &HF, &H10, &H11, &H12, &H13, &H14, &H15, &H16, &H17, &H18}
    Private Shared ReadOnly iv As Byte() = {&H1, &H2, &H3, &H4, &H5, &H6, &H7, &H8}

    Protected Friend Const m_myEncryptionKeyID As String = "YOUR_ENCRYPTION_KEY_ID" ' The Crypto Key GUID from the equivalent client license

    Public m_license As SWKClientLicense
    Public m_trialLicense As SWKTrialLicense

    ' The Active License and Trial License objects are helper property objects.
    ' The license functionality is very similar, but one requires more authentication. (Trial needs no authentication)
    Public m_currentLicense As SWKiClientLicense
    Public m_isLicenseValid As Boolean = False
    Public m_isTrial As Boolean = False


    ' Licensing status text.
    Protected Friend lblStatusText As String

    ' Menu state flags.
    Protected Friend bDeactivate As Boolean  ' Enables the Deactivate menu item
    Protected Friend bRefresh As Boolean     ' Enables the Refresh menu item

#End Region
#Region "  Member Code  "

    ' The Product type will determine your update policy and available reset days. Set the reset days equal to your update policy and add 5 to 7 days for system testing.  
    ' NOTE:  Freeware setting allows for unlimited resets. Use carefully.
    Public Const ResetDays As Integer = 30
    Public Const FailDays As Integer = 7

    Public Sub ReloadLicense()
        ' Load up the license.  Check to see if there is a Trial License.

        Trace.WriteLine("L:RL00100:  Entry.")

        If m_license.LoadFile() = False Then
            ' If no valid client license, check for trial.
            Trace.WriteLine("L:RL00200:  No real license, trying license.")
            m_trialLicense = New SWKTrialLicense(m_licenseFilePath, m_trialLicenseFilePath)
            m_currentLicense = m_trialLicense
            m_isTrial = True
            If m_trialLicense.LoadFile() = False Then
                Trace.WriteLine("L:RL00300:  Found license, unable to load it.")

                ' If no license exists, create a new trial license. 
                If m_trialLicense.CreateFreshTrial() = False Then
                    Trace.WriteLine("L:RL00400:  Unabled to create license.")
                    ' The application will still run without any identity in the license file. Trials and Licenses will have this problem until the license file is replaced.
                    ' NO License that will run this software.
                    lblStatusText = "Invalid.  " & m_license.LastError.ErrorString
                    Exit Sub
                End If

                ' Try to load the license file again, it will not load if the dates are corrupted. (User has been playing with time)
                If m_trialLicense.LoadFile() = False Then
                    Trace.WriteLine("L:RL00500:  Unabled to load newly created license.")
                    ' NO License that will run this software.
                    lblStatusText = "Invalid.  " & m_license.LastError.ErrorString
                    Exit Sub
                End If
            End If
        Else
            Trace.WriteLine("L:RL00600:  Loaded real license.")
            ' Valid Customer Licence
            m_currentLicense = m_license
            m_isTrial = False
        End If

        Trace.WriteLine("L:RL00700:  getting license status.")
        RefreshLicenseStatus()
        Trace.WriteLine("L:RL00800:  Complete.")
        Return
    End Sub

    Public Sub RefreshLicenseStatus()
        Dim dt As TimeSpan
        Dim sb As StringBuilder


        Trace.WriteLine("L:RLS00100:  Entry.")
        If Me.m_currentLicense.IsTrial = False Then
            Trace.WriteLine("L:RLS00200A:  Not a trial.")
            Me.bRefresh = True
            Me.bDeactivate = True
        Else
            Trace.WriteLine("L:RLS00200B:  Have a trial.")
            Me.bRefresh = False
            Me.bDeactivate = False
        End If

        Me.m_isLicenseValid = m_currentLicense.IsValid()
        Trace.WriteLine("L:RLS00300:  " & m_isLicenseValid.ToString())

        If m_isLicenseValid = False Then
            ' The license file must be corrupted, either the Trial or a Client license.
            Trace.WriteLine("L:RLS00400:  Invalid license")
            lblStatusText = "The license is invalid or expired."
            Return

        ElseIf m_currentLicense.IsTrial Then
            Trace.WriteLine("L:RLS00500:  Valid trial")
            ' Figure out how many days are left in the trial, and report it.
            Me.bRefresh = False
            Me.bDeactivate = False
            dt = m_currentLicense.EffectiveEndDate - DateTime.Now.Date
            lblStatusText = "Trial expires in " & Math.Round(dt.TotalDays, 0).ToString() & " days."

        Else
            ' This is a valid Customer License. See if we can deactivate it.
            Trace.WriteLine("L:RLS00600:  Valid, not trial")
            Me.bRefresh = True
            Me.bDeactivate = True
            sb = New StringBuilder()

            If m_license.Customer.FirstName <> "" And m_license.Customer.FirstName <> "UNREGISTERED" Then
                sb.Append("Registered To: ")
                sb.Append(m_license.Customer.FirstName)
            End If
            If m_license.Customer.LastName <> "" And m_license.Customer.LastName <> "UNREGISTERED" Then
                If sb.ToString() = "" Then
                    sb.Append("Registered To:")
                End If
                sb.Append(" ")
                sb.Append(m_license.Customer.LastName)
            End If
            If m_license.Customer.CompanyName <> "" And m_license.Customer.CompanyName <> "UNREGISTERED" Then
                If sb.ToString() = "" Then
                    sb.Append("Registered To:")
                End If
                sb.Append(" ")
                sb.Append("[" & m_license.Customer.CompanyName & "]")
            End If
            If sb.ToString() <> "" Then
                sb.Append(Environment.NewLine)
            End If
            sb.Append("License ID: " & m_license.LicenseID)

            Trace.WriteLine("L:RLS10000:  Full licensed")
            lblStatusText = "Fully Licensed. " & Environment.NewLine & sb.ToString()
            Trace.WriteLine("L:RLS10000:  " & lblStatusText)
        End If

    End Sub

    Public Sub ActiveOnline()
        ' Create a new registration.
        Dim frm As New SWKfrmActivateOnline(Me, m_license)
        frm.ShowDialog()
    End Sub


    Public Sub ActiveManually()
        ' Create a new registration.
        Dim frm As New SWKfrmActivateManually(Me, m_license)

        frm.ShowDialog()
    End Sub


    Public Sub refresh()
        ' Get a new license.
        m_license.RefreshLicense()
        ReloadLicense()

    End Sub

    Public Function WriteLicensePathToRegistry() As Boolean

        'Write the path of the current licence file to the registry
        Dim regKey As RegistryKey

        regKey = Registry.CurrentUser.OpenSubKey(InstallInfo.GetRegPath(), True)
        regKey.SetValue("LicenseLocation", m_licenseFilePath)
        regKey.Close()

        Dim p As New System.Diagnostics.Process

        p.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        p.StartInfo.FileName = InstallInfo.GetPath(False) & "InstallSamples.exe"
        p.StartInfo.Arguments = "/cplicloc"
        p.StartInfo.UseShellExecute = True
        p.StartInfo.Verb = "runas"
        p.Start()
        ' will wait for maximum five seconds after which it proceeds
        Dim completed As Boolean = p.WaitForExit(5000)

        WriteLicensePathToRegistry = completed
    End Function

    Public Shared Function GetDefaultHash(ByRef wb As Object, ByRef HiddenSheetName As String) As String
        Dim hiddenWS As Object = Nothing
        Dim tmphash As String

        Try
            hiddenWS = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As Exception
            ' We need to read the hash from original wb
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try

        If IsNothing(hiddenWS) = True Then
            tmphash = "perceptual"
        Else
            Try
                Dim theCell As Object = hiddenWS.Cells.Find(DefaultHash)
                Dim offsetCell = theCell.Offset(0, 1)
                tmphash = offsetCell.Value

            Catch ex As Exception
                tmphash = ""
            End Try
        End If

        Return tmphash
    End Function

    Public Shared Function GetDefaultHash2(ByRef wb As Object, ByRef HiddenSheetName As String) As String
        Dim hiddenWS As Object = Nothing
        Dim tmphash As String

        Try
            hiddenWS = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As Exception
            ' We need to read the hash from original wb
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()

        End Try

        If IsNothing(hiddenWS) = True Then
            tmphash = "perceptual"
        Else
            Try
                Dim theCell As Object = hiddenWS.Cells.Find("Commercial Demo Code2")
                Dim offsetCell = theCell.Offset(0, 1)
                tmphash = offsetCell.Value
            Catch ex As Exception
                tmphash = ""
            End Try
        End If

        Return tmphash
    End Function

    Public Shared Function Findhash(ByRef outdata(,) As Double) As String
        Dim llen As Integer
        Dim wlen As Integer
        Dim index As Integer
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim tmphash As String = Nothing
        llen = outdata.GetUpperBound(0)
        wlen = outdata.GetUpperBound(1)

        Dim hashStream(0 To ((llen + 1) * (wlen + 1) * 8)) As Byte
        Dim hashVal(0 To 8) As Byte
        index = 0
        For i = 0 To llen
            For j = 0 To wlen
                hashVal = BitConverter.GetBytes(outdata(i, j))
                For k = 0 To 7
                    hashStream(index + k) = hashVal(k)
                Next
                index = index + 8
            Next
        Next
        Dim instr As String = hashStream.ToString
        Dim instrlen As Integer

        Try
            instrlen = (instr.Length * 8)
            Dim myHash512 As New SHA512Managed
            myHash512.ComputeHash(hashStream)
            instr = Convert.ToBase64String(myHash512.Hash)

            Dim e As New MEXL_TripleDES(Licensing.key, Licensing.iv)
            Dim retStr As String = e.Encrypt(instr)

            tmphash = retStr

        Catch ex As Exception

        End Try

        Return tmphash


    End Function


    Private Sub TrimFileURI(ByRef path As String)
        If path.StartsWith("file:///") Then
            path = path.Remove(0, 8)
        End If

    End Sub

    Private Sub LoadLicenseFilePath()
        Trace.WriteLine("LLLFP00100")
        Trace.Flush()
        Dim path As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        Trace.WriteLine("LLLFP00100: " & path)
        m_licenseFilePath = System.IO.Path.Combine(path, "LicenseFile.xml")
        Trace.WriteLine("LLLFP00200:  " & m_licenseFilePath)
        Trace.Flush()
        path = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        m_trialLicenseFilePath = System.IO.Path.Combine(path, "TrialLicenseFile.xml")
        Trace.WriteLine("LLLFP00300:  " & m_trialLicenseFilePath)
        Trace.Flush()
        TrimFileURI(m_licenseFilePath)
        TrimFileURI(m_trialLicenseFilePath)
        Trace.WriteLine("LLLFP00400:  " & m_licenseFilePath)
        Trace.WriteLine("             " & m_trialLicenseFilePath)
        Trace.WriteLine("    checking " & InstallInfo.GetRegPath() & " for LicenseLocation")
        Trace.Flush()
        Dim key As RegistryKey = Registry.LocalMachine.OpenSubKey(InstallInfo.GetRegPath(), False)
        If Not (IsNothing(key)) Then
            Trace.WriteLine("LLLFP00500")
            Trace.Flush()
            Dim val As Object = key.GetValue("LicenseLocation", Nothing)
            If Not (IsNothing(val)) Then
                m_licenseFilePath = val
                Trace.WriteLine("LLLFP00600:  " & m_licenseFilePath)
                Trace.Flush()
            Else
                Trace.WriteLine("LLLFP00600:  Nothing")
                Trace.Flush()
            End If

            key.Close()
        End If

    End Sub

    Public Enum MenuModel As Integer
        All = -1
        None = 0
        Bass = 1


        Conjoint = 2
        CustomerChoice = 3


        CLV = 4
        GE = 5
        Positioning = 6
        ReAlloc = 7


        Segmentation = 8
        Pricing = 9
    End Enum


    Public Sub New()
        LoadLicenseFilePath()

        m_license = New SWKClientLicense(m_licenseFilePath)

        m_currentLicense = m_license
    End Sub

#End Region

End Class
