Imports ME4XL.SKCLNET.LFile
Imports System.IO

Imports System.Security.Cryptography
Imports Microsoft.Win32
Imports System.Runtime.InteropServices

Public Class Licensing
   Public appy As Connect
   Public Const DefaultHash As String = "Commercial Demo Code"
   Protected Friend Const m_myProductId As Integer = 262816
   Public m_licenseFilePath As String
   Public m_trialLicenseFilePath As String
   Protected Friend Const m_myClientKey As String = "<CLIENT_KEY>"
   Protected Friend Const m_myServerKey As String = "<SERVER_KEY>"
   Protected Friend Const m_myEncryptionKeyID As String = "<ENCRYPTION_KEY_ID>"

   Public m_license As SWKClientLicense 'billing-aware license
   Public m_trialLicense As SWKTrialLicense
   Public m_currentLicense As SWKiClientLicense
   Public m_isLicenseValid As Boolean
   Public m_isTrial As Boolean

   '--- registry data structure
   Protected Friend lblStatusText As String
   Protected Friend bDeactivate, bRefresh As Boolean

   ''' <summary>
   ''' Loads whichever license can be used and then refreshes the status fields. The real license in
   ''' m_license is tried first. If it does not load, a trial license object is built from both file
   ''' paths, and m_currentLicense and m_isTrial switch to it. That happens before its load is
   ''' attempted, so they point at the trial even when loading it fails. RefreshLicenseStatus runs
   ''' only once some license has loaded.
   ''' </summary>
   Public Sub ReloadLicense()
      Trace.WriteLine("L:RL00100:  Entry.")
      If Not m_license.LoadFile Then
         Trace.WriteLine("L:RL00200:  No real license, trying license at [" & m_licenseFilePath & "] and [" & m_trialLicenseFilePath & "].")
         'We didn't find a real license.
         'Let's look for a trial license.
         m_trialLicense = New SWKTrialLicense(m_licenseFilePath, m_trialLicenseFilePath)
         m_currentLicense = m_trialLicense
         m_isTrial = True
         If Not m_trialLicense.LoadFile Then
            Trace.WriteLine("L:RL00300:  Found license, unable to load it.")
            ' A trial that will not load is recreated and then loaded again. If either step fails,
            ' the method returns early, so m_isLicenseValid and the flags keep the values from the
            ' previous call. The status text takes its message from m_license.LastError, not from
            ' the trial object's error.
            If Not m_trialLicense.CreateFreshTrial Then
               Trace.WriteLine("L:RL00400:  Unabled to create license.")
               lblStatusText = "Invalid.  " & m_license.LastError.ErrorString
               Return
            Else
               If Not m_trialLicense.LoadFile Then
                  Trace.WriteLine("L:RL00500:  Unabled to load newly created license.")
                  lblStatusText = "Invalid.  " & m_license.LastError.ErrorString
                  Return
               End If
            End If
         Else
         End If
      Else
         Trace.WriteLine("L:RL00600:  Loaded real license.")
         m_currentLicense = m_license
         m_isTrial = False
      End If
      Trace.WriteLine("L:RL00700:  getting license status.")
      ' Reached only after either the real license or a trial license loaded, with
      ' m_currentLicense already pointing at it.
      RefreshLicenseStatus()
      Trace.WriteLine("L:RL00800:  Complete.")
   End Sub

   ''' <summary>
   ''' Derives m_isLicenseValid, bRefresh, bDeactivate and lblStatusText from m_currentLicense. It
   ''' needs ReloadLicense to have set m_currentLicense to a loaded license first. Product and
   ''' customer details are read from m_license, not from m_currentLicense, so that part only makes
   ''' sense when the current license is the real one.
   ''' </summary>
   Public Sub RefreshLicenseStatus()
      Dim diff As TimeSpan
      Dim SBRegistered As Text.StringBuilder

      Trace.WriteLine("L:RLS00100:  Entry.")
      ' These first values are provisional: a valid trial clears both flags again, and a valid
      ' real license sets both to True.
      If Not m_currentLicense.IsTrial Then
         Trace.WriteLine("L:RLS00200A:  Not a trial.")
         bRefresh = True
         bDeactivate = True
      Else
         Trace.WriteLine("L:RLS00200B:  Have a trial.")
         bRefresh = False
         bDeactivate = False
      End If
      m_isLicenseValid = m_currentLicense.IsValid()
      Trace.WriteLine("L:RLS00300:  " & m_isLicenseValid.ToString)
      '--------------------------------------------------------------------------------------------
      ' Not valid - pass back in lblStatusText up the chain.
      '--------------------------------------------------------------------------------------------
      If Not m_isLicenseValid Then
         Trace.WriteLine("L:RLS00400:  Invalid license")
         lblStatusText = "The license is invalid or expired."
      Else 'License is valid.
         If m_currentLicense.IsTrial Then 'trial license is valid
            Trace.WriteLine("L:RLS00500:  Valid trial")
            bRefresh = False
            bDeactivate = False

            ' Today's date has its time part removed, and the day count is rounded with
            ' Math.Round's default midpoint-to-even rule. For example, an end date ten days after
            ' today gives "Trial expires in 10 days.", and 2.5 days shows as 2.
            diff = m_currentLicense.EffectiveEndDate - DateTime.Now.Date
            lblStatusText = "Trial expires in " & Math.Round(diff.TotalDays, 0).ToString & " days."
            Trace.WriteLine("L:RLS00500:  ... for " & Math.Round(diff.TotalDays, 0).ToString & " days.")
            Trace.Flush()

         Else  'real license!
            Trace.WriteLine("L:RLS00600:  Valid, not trial")

            Trace.WriteLine("L:RLS00601:  ProductID " & CStr(m_license.Product.ProductID))
            Trace.WriteLine("L:RLS00602:  Product.ProductID " & CStr(m_license.Product.ProductID))
            Trace.WriteLine("L:RLS00603:  Product.ProductName " & CStr(m_license.Product.ProductName))
            ' Both branches end with bRefresh and bDeactivate True, because the two lines after
            ' this check set them regardless. The comparison with m_myProductId only shows up in
            ' the trace.
            If m_license.Product.ProductID <> m_myProductId Then
               Trace.WriteLine("L:RLS00650F:  " & CStr(m_license.Product.ProductID) & " != " & CStr(m_myProductId))
               bRefresh = True
               bDeactivate = True
            Else
               Trace.WriteLine("L:RLS00650S:  " & CStr(m_license.Product.ProductID) & " = " & CStr(m_myProductId))
            End If
            bRefresh = True
            bDeactivate = True

            SBRegistered = New Text.StringBuilder
            '----------------------------------------------------------------------
            ' build registration string
            '----------------------------------------------------------------------
            If m_license.Customer.FirstName <> "" And m_license.Customer.FirstName <> "UNREGISTERED" Then
               SBRegistered.Append("Registered To: ")
               SBRegistered.Append(m_license.Customer.FirstName)
            End If
            If m_license.Customer.LastName <> "" And m_license.Customer.LastName <> "UNREGISTERED" Then
               If SBRegistered.ToString = "" Then
                  SBRegistered.Append("Registered To:")
               End If
               SBRegistered.Append(" ")
               SBRegistered.Append(m_license.Customer.LastName)
            End If
            If m_license.Customer.CompanyName <> "" And m_license.Customer.CompanyName <> "UNREGISTERED" Then
               If SBRegistered.ToString = "" Then
                  SBRegistered.Append("Registered To:")
               End If
               SBRegistered.Append(" ")
               SBRegistered.Append("[" & m_license.Customer.CompanyName & "]")
            End If
            ' The newline is added only when some registration text exists, so a license with no
            ' names shows just "Fully Licensed.", a newline and the License ID line.
            If SBRegistered.ToString <> "" Then
               SBRegistered.Append(Environment.NewLine)
            End If
            SBRegistered.Append("License ID: " & CStr(m_license.LicenseID))

            Trace.WriteLine("L:RLS10000:  Full licensed")

            lblStatusText = "Fully Licensed. " & Environment.NewLine & SBRegistered.ToString
            Trace.WriteLine("L:RLS10000:  " & lblStatusText)

         End If 'If m_currentLicense.IsTrial Then 'trial license is valid
      End If 'If Not m_isLicenseValid Then
   End Sub

   ''' <summary>
   ''' The activation dialogs always receive the real license object in m_license, even while a
   ''' trial is current, along with this instance.
   ''' </summary>
   Public Sub ActivateOnline()
      Dim frm As SWKfrmActivateOnline = New SWKfrmActivateOnline(Me, m_license)
      frm.ShowDialog()
   End Sub
   Public Sub ActivateManually()
      Dim frm As New SWKfrmActivateManually(Me, m_license)
      frm.ShowDialog()
   End Sub

   ''' <summary>
   ''' Refreshes the real license and reports the outcome in a message box. It then reloads in
   ''' either case, so the status fields match whatever license can now be loaded, which may be a
   ''' trial.
   ''' </summary>
   Public Sub refresh()
      If m_license.RefreshLicense() Then
         MessageBox.Show("The license has been refreshed successfully.", "License Refresh", MessageBoxButtons.OK, MessageBoxIcon.Information)
      Else
         MessageBox.Show("The license was not refreshed.  Error: (" & m_license.LastError.ErrorNumber & ")" & m_license.LastError.ErrorString, "License Refresh", MessageBoxButtons.OK, MessageBoxIcon.Warning)
      End If
      ReloadLicense()
   End Sub

   ''' <summary>
   ''' Stores m_licenseFilePath under LicenseLocation in the current user's key, creating the key
   ''' when it is missing. It then starts the installer's helper executable with /cplicloc and waits
   ''' for it. The return value tells only whether the helper exited within the wait, not its exit
   ''' code. LoadLicenseFilePath reads LicenseLocation from the local machine hive, so a value
   ''' written here is not read back by this class.
   ''' </summary>
   Public Function WriteLicensePathToRegistry() As Boolean
      Dim regKey As RegistryKey = Registry.CurrentUser.OpenSubKey(InstallInfo.GetRegPath(), True)
      If IsNothing(regKey) Then
         regKey = Registry.CurrentUser.CreateSubKey(InstallInfo.GetRegPath, RegistryKeyPermissionCheck.ReadWriteSubTree)
         Trace.WriteLine("L:WLPTR00100:  Creating registry key for license path")
      End If
      If IsNothing(regKey) Then
         'something went wrong.
         MessageBox.Show("Unable to open current user's registry to save location.")
         Trace.WriteLine("L:WLPTR00200:  Still no registry key.")
         Return False
      Else
         regKey.SetValue("LicenseLocation", m_licenseFilePath)
         regKey.Close()
         Trace.WriteLine("L:WLPTR00300:  copied " & m_licenseFilePath & " to HKCU\LicenseLocation")
         '------------------------------------------------------------
         ' The licensing vendor advised us to make sure that what we'd written got
         ' propogated all the way to the windows services that manage the license.
         ' We have a short small executable inside our installation that one may
         ' run with the option:
         '   'cplicloc'
         ' We'll make a permissions prompt for UAC-enabled Windows Versions >= Vista (6).
         '------------------------------------------------------------
         Dim p As New Process()
         p.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
         p.StartInfo.FileName = InstallInfo.GetPath(False) & "InstallSamples.exe"
         Trace.WriteLine("L:WLPTR00400:  Running " & p.StartInfo.FileName)
         p.StartInfo.Arguments = "/cplicloc"
         ' The "runas" verb takes effect only through the shell, which is why UseShellExecute must
         ' stay True for the elevation prompt to appear.
         p.StartInfo.UseShellExecute = True 'the prompt, with UseShellExecute=False would mask the prompt.
         If Environment.OSVersion.Version.Major >= 6 Then
            p.StartInfo.Verb = "runas"
         End If
         p.Start()
         ' WaitForExit returns False if the helper is still running after 5000 ms. The process is
         ' left running, and the method reports False.
         Dim bDidFinish As Boolean = p.WaitForExit(5000) 'onlystart time: 1.4 secdo not have this, then Excel freezes.
         Return bDidFinish
      End If
   End Function

   ''' <summary>
   ''' Sets both file paths, including any registry override, and then builds the real license
   ''' object, which starts as the current license. No file is loaded here; ReloadLicense must be
   ''' called before the status fields mean anything.
   ''' </summary>
   Public Sub New()

      '-------------------------------------------------------------------------------
      ' Determine which file (user or app) to use as the license file, but use the
      ' relevant one depending on environment (Civilian or Federal).
      '-------------------------------------------------------------------------------
      m_isLicenseValid = False
      m_isTrial = False
      LoadLicenseFilePath()
      m_license = New SWKClientLicense(m_licenseFilePath)
      m_currentLicense = m_license

   End Sub

   ''' <summary>
   ''' All (-1) and None (0) are the whole-menu results of EnabledMenus. The values 1 to 9 match the
   ''' single-model codes that EnabledMenus reads from the first license's user number.
   ''' </summary>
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

   Public Shared Sub MessageBoxCommercialDemo()
      MessageBox.Show("You are using the demonstration version of Marketing Engineering for Excel which will allow you to use our OfficeStar examples to see the functionality of the software.  The examples can be found in My Marketing Engineering, usually installed in My Documents." + Environment.NewLine + "The software you have installed is production-ready, but requires a license to activate full functionality.  To purchase a license, please click on ME>XL -> About Marketing Engineering for Excel -> Buy Now", "Demo Mode!", MessageBoxButtons.OK, MessageBoxIcon.Stop)
   End Sub

   Public Const ResetDays As Integer = 30
   Public Const FailDays As Integer = 7

   ''' <summary>
   ''' wb is a late-bound workbook. A missing hidden sheet is traced, the exception is swallowed,
   ''' and "perceptual" is returned. Otherwise the cell containing DefaultHash is found and the
   ''' value of the cell to its right is returned. If the text is not found, or the value cannot
   ''' become a String, the exception makes the result "".
   ''' </summary>
   Public Shared Function GetDefaultHash(ByRef wb As Object, ByRef HiddenSheetName As String) As String
      Dim ws As Object = Nothing
      Dim ModeLookup As Object
      Try
         ws = wb.Worksheets(HiddenSheetName)
         Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
         Trace.Flush()
      Catch ex As Exception
         Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
         Trace.Flush()
      End Try
      If IsNothing(ws) Then Return "perceptual"
      Try
         ModeLookup = (ws.Cells.Find(DefaultHash)).Offset(0, 1)
         GetDefaultHash = ModeLookup.Value
      Catch ex As Exception
         Return ""
      End Try
   End Function

   ''' <summary>
   ''' Works the same way as GetDefaultHash, except that the label searched for is the literal
   ''' "Commercial Demo Code2" instead of DefaultHash.
   ''' </summary>
   Public Shared Function GetDefaultHash2(ByRef wb As Object, ByRef HiddenSheetName As String) As String
      Dim ws As Object = Nothing
      Dim ModeLookup As Object
      Try
         ws = wb.Worksheets(HiddenSheetName)
         Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
         Trace.Flush()
      Catch ex As Exception
         Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
         Trace.Flush()
      End Try
      If IsNothing(ws) Then Return "perceptual"
      Try
         ModeLookup = (ws.Cells.Find("Commercial Demo Code2")).Offset(0, 1)
         GetDefaultHash2 = ModeLookup.Value
      Catch ex As Exception
         Return ""
      End Try
   End Function

   ''' <summary>
   ''' Builds a key string from a two-dimensional array of doubles. Each element is turned into its
   ''' 8 BitConverter bytes, row by row, so a 2 by 3 array fills 48 bytes in the order (0,0), (0,1),
   ''' (0,2), (1,0) and onward. Those bytes are hashed with SHA-512, the hash is Base64-encoded, and
   ''' the result is encrypted with MEXL_TripleDES using the shared key and iv. Any exception while
   ''' hashing or encrypting yields "". Changing the byte order or the element order changes every
   ''' key produced.
   ''' </summary>
   Public Shared Function Findhash(ByRef outdata As Double(,)) As String
      'Creates a license key based on output data
      'All in one place for consistency
      Dim Text(), text2() As Byte
      Dim i, j, Len, index, iii As Integer

      i = outdata.GetUpperBound(0)
      j = outdata.GetUpperBound(1)
      ReDim Text((i + 1) * (j + 1) * 8)
      ReDim Text2(8)
      index = 0
      For iii = 0 To i
         For jjj As Integer = 0 To j
            Text2 = BitConverter.GetBytes(outdata(iii, jjj))
            For ix As Integer = 0 To 7
               Text(index + ix) = Text2(ix)
            Next
            index = index + 8
         Next
      Next
      Dim res As String
      res = Text.ToString

      Try
         Len = res.Length * 8
         Dim p As New SHA512Managed()
         ' ComputeHash stores its result in p.Hash, which is read on the next line instead of the
         ' return value.
         p.ComputeHash(Text)
         res = Convert.ToBase64String(p.Hash)
         Dim sECURL As New MEXL_TripleDES(key, iv)
         Dim encLite As String = sECURL.Encrypt(res)
         Return encLite
      Catch
         Return ""
      End Try
   End Function
#Region "Move to Licensing File"
   ''' <summary>
   ''' The sizes match Triple DES: a 24-byte key and an 8-byte IV, which is one block. Findhash uses
   ''' both, so any change alters every hash it returns.
   ''' </summary>
   Private Shared ReadOnly key() As Byte = New Byte(23) {} ' placeholder for the 24-byte key
   Private Shared ReadOnly iv() As Byte = New Byte(7) {} ' placeholder for the 8-byte IV
   ''' <summary>
   ''' Chooses which menus to enable from two license files, the desktop one in LFile1 and the
   ''' network one in LFile2. A single-model code stored in LFile1 can narrow the result to one
   ''' model, or trigger a dialog where the user picks one.
   ''' </summary>
   Public Shared Function EnabledMenus(ByRef LFile1 As SKCLNET.LFile, ByRef LFile2 As SKCLNET.LFile) As Licensing.MenuModel
      Trace.WriteLine("L_____:  F1")
      Trace.Flush()
#Region "start date trace"
      Trace.WriteLine("L_____:  F1.1")
      Trace.Flush()
#End Region
      '------------------------------------------------------------------------------------
      ' If there is a network license in place and expired then use that,
      ' Otherwise loop through the desktop license file.
      '------------------------------------------------------------------------------------
      Dim bMenus As Boolean
#Region "newbits"
      ' This block only sets bMenus for tracing purposes. The test on both expiry states after it
      ' overwrites bMenus whatever this block decided.
      If LFile2.IsExpired() Or LFile2.IsDemo() Then
         If LFile2.IsExpired() Then Trace.WriteLine("LM0001:  Network license is expired")
         If LFile2.IsDemo() Then
            Trace.WriteLine("LM0001:  Network license is a demo")
            Trace.WriteLine("         " & CStr(LFile2.DaysLeft()) & " days in demo")
         End If
#End Region
         Trace.WriteLine("LM0001:  Not using a network license")
         bMenus = False
         If LFile1.IsClockTurnedBack Then
            Trace.WriteLine("LM0002:  Clock was turned back")
            bMenus = False
         End If
         If LFile1.IsDemo() And LFile1.DaysLeft() > 0 Then
            bMenus = True
            Trace.WriteLine("LM0003:  " & CStr(LFile1.DaysLeft()) & " days in demo")
         End If

         If LFile1.DaysLeft() > 0 Then
            bMenus = True
            Trace.WriteLine("LM0004:  " & CStr(LFile1.DaysLeft()) & " days left (demo or registered)")
         End If
         If LFile1.IsExpired Then
            bMenus = False
            Trace.WriteLine("LM0005:  License has Expired")
         End If

      ElseIf LFile2.DaysLeft() > 0 Then
         Trace.WriteLine("LM0006:  Network ok for " & CStr(LFile2.DaysLeft()) & " days")
         bMenus = True
      End If

      ' This decides bMenus on its own: False only when both licenses are expired, otherwise True.
      ' A demo or a turned-back clock does not change it here.
      If LFile1.IsExpired() And LFile2.IsExpired Then
         bMenus = False
         Trace.WriteLine("LM0010:  Both licenses are expired.")
      Else
         bMenus = True
         Trace.WriteLine("LM0010:  At least one license is valid.")
         If LFile1.IsExpired() Then
            Trace.WriteLine("LM0011:  ... but not the 1st one")
         End If
         If LFile2.IsExpired Then
            Trace.WriteLine("LM0011:  ... but not the 2nd one")
         End If
      End If
      '------------------------------------------------------------
      ' This is the single model test code
      '------------------------------------------------------------
      Dim SingleModelType As Integer = 0
      ' User number slot 1 of the desktop license holds the single-model code. 0 means no single
      ' model and 255 means the model has not been chosen yet.
      SingleModelType = LFile1.getusernumber(1)
      Trace.WriteLine("LM0020:  Hypothetical single model code " & CStr(SingleModelType))
      ' Codes 1 to 9 take effect only for a desktop license that is neither expired nor a demo.
      ' Any other nonzero code falls through, so 255 is handled below even when this test passes.
      If Not LFile1.IsExpired And Not LFile1.IsDemo And Not SingleModelType = 0 Then
         Trace.WriteLine("LM0021:  Single model" & CStr(SingleModelType))
         Trace.Flush()
         Select Case SingleModelType
            Case 1
               Return MenuModel.Bass
            Case 2
               Return MenuModel.Conjoint
            Case 3
               Return MenuModel.CustomerChoice
            Case 4
               Return MenuModel.CLV
            Case 5
               Return MenuModel.GE
            Case 6
               Return MenuModel.Positioning
            Case 7
               Return MenuModel.ReAlloc
            Case 8
               Return MenuModel.Segmentation
            Case 9
               Return MenuModel.Pricing
         End Select
      End If
      ' Code 255 opens the model dialog whatever the license state. On OK, the choice is written
      ' back into slot 1, so later calls return it directly while the desktop license is non-demo
      ' and unexpired. On cancel, the result depends only on whether the network license is
      ' expired, not on bMenus.
      If SingleModelType = 255 Then
         Trace.WriteLine("LM0029:  Checking Single Model")
         Trace.Flush()

         Dim res As DialogResult
         Dim fm As frmLicenseModel = New frmLicenseModel
         res = fm.ShowDialog()
         If res = DialogResult.OK Then
            Trace.WriteLine("LM00030:  Setting Single Model: " & CStr(res))
            Trace.Flush()
            LFile1.setusernumber(1, fm.model)
            Return fm.model
         Else
            'Returning all menus as a temporary solution so we can get past this & continue with testing if not single model.
            If Not LFile2.IsExpired Then
               Trace.WriteLine("LM0031:  Menus active.")
               Trace.Flush()
               Return MenuModel.All 'True
            Else
               Trace.WriteLine("LM0031:  Menus inactive.")
               Trace.Flush()
               Return MenuModel.None 'False
            End If
         End If
      End If 'single model type
      Trace.WriteLine("LM0040:  Not single model")
      If bMenus Then
         Trace.WriteLine("LM0041:  Menus active.")
         Trace.Flush()
         Return MenuModel.All 'True
      Else
         Trace.WriteLine("LM0041:  Menus inactive.")
         Trace.Flush()
         Return MenuModel.None 'False
      End If
   End Function
#End Region 'EnabledMenus

#Region "Path stuff for Federal users"
   Private Sub TrimFileURI(ByRef path As String)
      If path.StartsWith("file:///") Then
         path = path.Remove(0, 8)
      End If
   End Sub
   ''' <summary>
   ''' Both files default to the common application data folder, as LicenseFile.xml and
   ''' TrialLicenseFile.xml. A LicenseLocation value under the local machine key, opened read-only,
   ''' replaces only the main license path. The trial path is never overridden, and the registry
   ''' value is used as stored, without being passed through TrimFileURI.
   ''' </summary>
   Private Sub LoadLicenseFilePath()
      'Determine which file (user or app) to use as the license file.
      '   license for Civilian environment: user-account file created at run-time.
      '   license for Federal environment: app file, that installer put in place.
      'Also check the registry entry, which someone could use to overide this program's decisions.
      Trace.WriteLine("LLLFP00100")
      Trace.Flush()
      Dim strPath As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
      Trace.WriteLine("LLLFP00100: " & strPath)
      m_licenseFilePath = Path.Combine(strPath, "LicenseFile.xml")
      Trace.WriteLine("LLLFP00200:  " & m_licenseFilePath)
      Trace.Flush()

      strPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
      m_trialLicenseFilePath = Path.Combine(strPath, "TrialLicenseFile.xml")
      Trace.WriteLine("LLLFP00300:  " & m_trialLicenseFilePath)
      Trace.Flush()

      'Not sure why it wanted to start this string with 'file:///'.
      '   For now, let's try it without them.
      TrimFileURI(m_licenseFilePath)
      TrimFileURI(m_trialLicenseFilePath)
      Trace.WriteLine("LLLFP00400:  " & m_licenseFilePath)
      Trace.WriteLine("             " & m_trialLicenseFilePath)

      'Now, look in the registry, see if they want to over-ride.
      Trace.WriteLine("    checking HKLM\" & InstallInfo.GetRegPath() & " for LicenseLocation")
      Trace.Flush()
      Dim regKey As RegistryKey = Registry.LocalMachine.OpenSubKey(InstallInfo.GetRegPath(), False)

      If Not IsNothing(regKey) Then
         Trace.WriteLine("LLLFP00500")
         Trace.Flush()

         Dim RegVal As Object = regKey.GetValue("LicenseLocation", Nothing)
         If Not IsNothing(RegVal) Then
            ' The registry object is converted implicitly to String. A value that is not a string,
            ' such as a DWORD, is converted to its text form.
            m_licenseFilePath = RegVal
            Trace.WriteLine("LLLFP00600:  " & CStr(m_licenseFilePath))
            Trace.Flush()
         Else
            Trace.WriteLine("LLLFP00600:  Nothing")
            Trace.Flush()
         End If

         regKey.Close()
      End If
   End Sub
#End Region
End Class
