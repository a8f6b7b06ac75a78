Imports System.IO
Imports ME4XL.SKCLNET
Imports Microsoft.Win32
Imports System.Windows.Forms

''' <summary>
''' Runs license activation and later license checks against two SKCLNET.LFile objects: the first
''' holds a standalone license and the second a network license. Activate loops over a license
''' dialog and sends the entered ID and password through SK_GetTCData. On success it opens the
''' license file with pp_lfopen, applies the returned trigger code and closes it again.
''' ActivateSilentNet runs the same open, trigger and close sequence without any UI, using network
''' credentials read back from the ValraRo registry key. PostDate and PhoneHome use whichever LFile
''' has a positive user number 2 to query the server, then either pull the expiry dates earlier or
''' set them to 01/01/2000. WriteNetPass and GetNetPassword share the key and iv fields, so a
''' password one encrypts can be decrypted by the other.
''' </summary>
Public Class Purchase
    ''' <summary>
    ''' Shared by WriteNetPass and GetNetPassword, so any change here makes passwords that are
    ''' already stored unreadable. Its 24-byte size matches a three-key Triple DES key.
    ''' </summary>
    Private Shared ReadOnly key() As Byte = New Byte(23) {} 'KEY_PLACEHOLDER
    ''' <summary>
    ''' The 8-byte length matches the 64-bit Triple DES block size; this must stay paired with key.
    ''' </summary>
    Private Shared ReadOnly iv() As Byte = New Byte(7) {} 'IV_PLACEHOLDER

    ''' <summary>
    ''' Sent as the P query parameter of the purchase page URL that ShowBuyDialog opens.
    ''' </summary>
    Private Const ME4ExcelHardCoded As Integer = 262816
    ''' <summary>
    ''' Win32 shell call used only to open the purchase URL; hwnd 0 gives no owner window, and
    ''' nShowCmd 1 shows the window normally.
    ''' </summary>
    Private Declare Function ShellExecute Lib "shell32.dll" (ByVal hwnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer

    ''' <summary>
    ''' Returns True only when every step succeeds: SK_GetTCData returns 0, pp_tcode returns
    ''' nonzero, and both pp_lfopen and pp_eztrig1ex return 1. Exit Function on any failure returns
    ''' the default False. It opens the network ini and passes 16801 to both pp_tcode and
    ''' pp_eztrig1ex; that value must match between the two calls.
    ''' </summary>
    Public Shared Function ActivateSilentNet(ByRef LFile1 As SKCLNET.LFile) As Boolean
        Trace.WriteLine("P_____:  F1")
        Trace.Flush()

        Dim CEnum As Integer
        Dim compno As Integer
        Dim ExpireDate As Integer
        Dim TrigCode As Integer
        Dim cnt As Integer

        ' These are the values WriteNetPass stored after an earlier successful interactive network
        ' activation.
        Dim NetLicense As String = GetNetLicense()
        Dim NetPassword As String = GetNetPassword()
        Dim NetProxy As String = GetNetProxy()

        'Conected?
        CEnum = pp_cenum()
        ' The same CEnum and compno go to the server request and to both later trigger calls, so
        ' all three calls must see identical values.
        compno = pp_compno(128, "", "")

        'Attempt silent activation
        cnt = SWK_AutoCL_Declares.SK_GetTCData("swk", NetProxy, "/solo/unlock/getcode.asp", NetLicense, NetPassword, CEnum, compno, TrigCode, ExpireDate, 0)

        ' A 0 return means success; TrigCode and ExpireDate are filled by reference.
        If cnt = 0 Then
            'Process triggers
            cnt = pp_tcode(TrigCode, CEnum, compno, 16801)
            If cnt = 0 Then
                Trace.WriteLine("    Silent Activiation Failure at Trigger Conversion")
                Exit Function
            End If
            cnt = pp_lfopen(InstallInfo.GetNetIni, 0, 1, "NET_LICENSE_FILE_PASSWORD", PPP_Definitions.lfhandle)
            If cnt <> 1 Then
                Trace.WriteLine("    Silent Activiation Failure at License Open")
                Exit Function
            End If
            ' The pp_upddate result is overwritten straight away and never checked.
            cnt = pp_upddate(lfhandle, 1)
            cnt = pp_eztrig1ex(lfhandle, TrigCode, ExpireDate, 0, CEnum, compno, 16801, 123, 0, 0) 'silent update
            If cnt <> 1 Then
                Trace.WriteLine("    Silent Activiation Failure at Trigger Handling")
                ' The handle is closed on this failure path too, so the license file is not left
                ' open.
                cnt = pp_lfclose(lfhandle)
                Exit Function
            End If
            cnt = pp_lfclose(lfhandle)
            Trace.WriteLine("    Silent Activiation Success")
            Return True
        Else
            Trace.WriteLine("    Silent Activiation Failure at Automation")
        End If
        Return False
    End Function
    ''' <summary>
    ''' Get codes and activate software.
    ''' </summary>
    ''' <param name="LFile1">License file 1</param>
    ''' <param name="LFile2">License file 2</param>
    ''' <returns>Success flag</returns>
    Public Shared Function Activate(ByRef LFile1 As SKCLNET.LFile, ByRef LFile2 As SKCLNET.LFile, ByRef parent As Form) As Boolean
        Dim NumberUsed As Integer
        Dim IsNetwork As Boolean
        Dim U As Integer
        Dim CEnum As Integer
        Dim compno As Integer
        Dim returnString As New System.Text.StringBuilder(100)
        Dim Success As Boolean = False

        Trace.WriteLine("P_____:  F2")
        Trace.Flush()

        ' One dialog instance is reused across retries, so the license, password and proxy fields
        ' keep what the user last typed.
        Dim NetLicense As New frmLicense

        Dim lfhandle As Integer
        Dim OptionID As Integer
        Dim ProductID As Integer
        Dim cnt As Integer
        Dim TrigCode As Integer
        Dim FP As Integer
        Dim tFile As SKCLNET.LFile

        Dim dr As DialogResult = Windows.Forms.DialogResult.Retry
        Dim DLdate As DateTime

        'Loop until valid key or cancel is pressed
        While dr = Windows.Forms.DialogResult.Retry

            If NetLicense.ShowDialog = Windows.Forms.DialogResult.OK Then
                Trace.WriteLine("LA0001:  Checking " & NetLicense.txtLicense.Text)

                'Test for Network
                If NetLicense.txtLicense.Text.ToUpper.Contains("U") Then
                    Trace.WriteLine("LA0002:  Network license")
                    tFile = LFile2
                    IsNetwork = True
                    'strip out the U to get the license number
                    NetLicense.txtLicense.Text = NetLicense.txtLicense.Text.ToUpper.Replace("U", "")
                    U = Integer.Parse(NetLicense.txtLicense.Text)
                    LFile2.SetUserNumber(2, U)
                    LFile2.SetUserString(2, NetLicense.txtPassword.Text)

                Else
                    Trace.WriteLine("LA0002:  Non-network license")
                    tFile = LFile1
                    IsNetwork = False
                    U = Integer.Parse(NetLicense.txtLicense.Text)
                    LFile1.SetUserNumber(2, U)
                    LFile1.SetUserString(2, NetLicense.txtPassword.Text)

                End If

                Trace.WriteLine("LA0003:  Getting codes for " & NetLicense.txtLicense.Text)
                Trace.Flush()

                'Conected?
                CEnum = pp_cenum()
                compno = pp_compno(128, "", "")
                Trace.WriteLine("LA0004:    using " & CEnum & ", " & compno)
                Trace.Flush()

                'Do Call
                cnt = SWK_AutoCL_Declares.SK_GetTCData("swk", NetLicense.txtProxy.Text, "/solo/unlock/getcode.asp", NetLicense.txtLicense.Text, NetLicense.txtPassword.Text, CEnum, compno, TrigCode, FP, 0)

                Trace.WriteLine("LA0005:    returned " & cnt)
                Trace.WriteLine("    " & TrigCode)
                Trace.WriteLine("    " & FP)
                Trace.Flush()
                ' The return code is checked in this order: 100 means bad credentials, 7 means the
                ' use limit is reached, the listed group means network problems, and any other
                ' nonzero value below 100 gets the library's error string. Everything else goes to
                ' processing: 0, but also values above 100. For example, 3 shows the generic
                ' error, while 150 is processed as a success.
                If cnt = 100 Then
                    dr = MessageBox.Show("LicenseID and/or Password Invalid!", "Registration Error", MessageBoxButtons.RetryCancel, MessageBoxIcon.Stop)
                ElseIf cnt = 7 Then
                    dr = MessageBox.Show("This LicenseID has already been used the alloted number of times.  Please contact support@vendor.example", "Registration Error", MessageBoxButtons.RetryCancel, MessageBoxIcon.Stop)
                ElseIf (cnt = 2 Or cnt = 4 Or cnt = 10 Or cnt = 13 Or cnt = 15 Or cnt = 18) Then
                    dr = MessageBox.Show("Error " & cnt & ":  Please check network settings.", "Registration Error", MessageBoxButtons.RetryCancel, MessageBoxIcon.Stop)
                ElseIf cnt < 100 And Not cnt = 0 Then
                    Trace.WriteLine("LA0006:   Getting error string")
                    Trace.Flush()
                    SWK_AutoCL_Declares.SK_GetErrorStr(cnt, returnString.ToString)
                    Trace.WriteLine("LA0007:    Error " & cnt & ": " & returnString.ToString)
                    Trace.Flush()
                    dr = MessageBox.Show("Error " & cnt & ": " & returnString.ToString & " Please contact support@vendor.example", "Registration Error", MessageBoxButtons.RetryCancel, MessageBoxIcon.Stop)
                Else
                    Trace.WriteLine("LA0006:  Processing Codes")
                    Trace.Flush()

                    'get purchase info from SWKey
                    GetPurchaseIDs(NetLicense.txtLicense.Text, NetLicense.txtPassword.Text, ProductID, OptionID, DLdate)
                    ' This product and option pair sets user number 1 on LFile1 to 255, even when
                    ' the license is a network one.
                    If ProductID = 81976 And OptionID = 7365 Then LFile1.SetUserNumber(1, 255) 'Set the super user flag if package account

                    ' The interactive path uses 43504 in both pp_tcode and pp_eztrig1ex, where the
                    ' silent path uses 16801.
                    cnt = pp_tcode(TrigCode, CEnum, compno, 43504) 'process trigger code from web call

                    Trace.WriteLine("LA0020:   Pro code")
                    Trace.Flush()
                    'Open license and update trigger
                    cnt = pp_lfopen(InstallInfo.GetIni, 0, 1, "LICENSE_FILE_PASSWORD", lfhandle)
                    cnt = pp_upddate(lfhandle, 1) 'force update of license without code
                    'update the license on SWKey 
                    cnt = pp_eztrig1ex(lfhandle, TrigCode, FP, 0, CEnum, compno, 43504, 123, 0, 0) 'silent update
                    cnt = pp_copyadd(lfhandle, 0, 0)

                    Trace.WriteLine("LA0030:   Closing license ")
                    Trace.Flush()
                    cnt = pp_lfclose(lfhandle)

                    If cnt = 1 Then
                        Trace.WriteLine("LA SKE 0080")
                        Trace.Flush()
                    End If

                    If cnt = 1 Then
                        MessageBox.Show("Action Complete!", "Registration Status", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Success = True
                        ' Setting Cancel ends the loop after a success.
                        dr = Windows.Forms.DialogResult.Cancel
                    End If
                End If
            Else
                ' The dialog was closed without OK, so the loop ends with Success still False.
                dr = Windows.Forms.DialogResult.Cancel
            End If
        End While

        Trace.WriteLine("LA0100:  Finished loop ")
        Trace.Flush()

        ' Only a successful network activation stores its credentials for ActivateSilentNet and
        ' sets the AlertUser value through KillSplash.
        If Success And IsNetwork Then
            'Write password to registry for use by network instances
            Trace.WriteLine("LA0110:   Closing license ")
            Trace.Flush()
            WriteNetPass(NetLicense.txtLicense.Text, NetLicense.txtPassword.Text, NetLicense.txtProxy.Text)
            KillSplash()
        End If

        ' User number 4 on LFile1 counts standalone activations. It is always read, but
        ' incremented only on standalone success; for example, 2 becomes 3.
        NumberUsed = LFile1.GetUserNumber(4)

        'Standalone only
        If Success And Not IsNetwork Then
            Trace.WriteLine("LA0120:   Updating count")
            Trace.Flush()
            NumberUsed += 1
            LFile1.SetUserNumber(4, NumberUsed)
        End If

        Trace.WriteLine("LA0200:   " & NumberUsed & " activations used (excluding network).  [" & Success & "]")
        Trace.Flush()

        ' This runs on every exit, including cancel. Both files are then reopened so that later
        ' reads see the new values.
        PostDate(LFile1, LFile2)

        'Update GUI
        Trace.WriteLine("LA0210")
        Trace.Flush()
        LFile1.ReOpen()
        LFile2.ReOpen()

        Return Success
    End Function
    ''' <summary>
    ''' Prefers LFile1's license ID and falls back to LFile2's. With neither positive, it returns
    ''' before any server call.
    ''' </summary>
    Public Shared Sub PhoneHome(ByRef LFile1 As SKCLNET.LFile, ByRef LFile2 As SKCLNET.LFile)
        Dim LicID As Integer
        Dim licstat As String
        Dim ResetDays As String
        Dim cnt As Long
        Dim LfNum1 As String
        Dim LfNum2 As String

        licstat = ""
        ResetDays = ""

        LfNum1 = LFile1.GetUserNumber(2)
        LfNum2 = LFile2.GetUserNumber(2)
        If LfNum1 > 0 Then
            LicID = LfNum1
            Trace.WriteLine("PH0005:  License 1: " & LicID)
            Trace.Flush()
        ElseIf LfNum2 > 0 Then
            LicID = LfNum2
            Trace.WriteLine("PH0005:  License 2: " & LicID)
            Trace.Flush()
        Else
            Trace.WriteLine("PH0005:  No license")
            Trace.Flush()
            Exit Sub
        End If

        ' Filled with 15 spaces before it is passed to SK_GetLicenseStatus.
        ResetDays = Space(15)
        Try
            cnt = SWK_AutoCL_Declares.SK_GetLicenseStatus("swk", "", "/solo/customers/getlicensestatus.asp", LicID, licstat, ResetDays, 0, 0)
            ' After trimming, one trailing character is dropped when more than one remains, so
            ' "RETx" becomes "RET". A trimmed result of exactly "RET" would become "RE" and match
            ' no case.
            ResetDays = Trim(ResetDays)
            If Len(ResetDays) > 1 Then ResetDays = Left(ResetDays, Len(ResetDays) - 1)
            Trace.WriteLine("PH0010:  " & ResetDays)
            Trace.Flush()

            ' RET and FRD both set the hard and soft expiry of both files to 01/01/2000 and reopen
            ' them. OK and the empty string only write to the trace, and any other value matches
            ' nothing.
            Select Case ResetDays
                Case "RET"
                    MessageBox.Show("This license has been refunded.  Please contact support@licensing.example if you believe this to be in error.", "License Compromised", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                    LFile1.ExpireDateHard = "01/01/2000"
                    LFile1.ExpireDateSoft = "01/01/2000"
                    LFile2.ExpireDateHard = "01/01/2000"
                    LFile2.ExpireDateSoft = "01/01/2000"
                    LFile1.ReOpen()
                    LFile2.ReOpen()
                    Trace.WriteLine("PH0015:  Refunded license")
                    Trace.Flush()
                Case "FRD"
                    MessageBox.Show("This license has been compromised.  Please contact support@licensing.example if you believe this to be in error.", "License Compromised", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                    LFile1.ExpireDateHard = "01/01/2000"
                    LFile1.ExpireDateSoft = "01/01/2000"
                    LFile2.ExpireDateHard = "01/01/2000"
                    LFile2.ExpireDateSoft = "01/01/2000"
                    LFile1.ReOpen()
                    LFile2.ReOpen()
                    Trace.WriteLine("PH0015:  Compromised license")
                    Trace.Flush()

                Case "OK"
                    Trace.WriteLine("PH0015:  Updating ResetDays")
                    Trace.Flush()

                Case ""
                    Trace.WriteLine("PH0015:  Updating FailDays")
                    Trace.Flush()

            End Select
            Trace.WriteLine("PH0020:  Updating ResetDays")
            Trace.Flush()

            Trace.WriteLine("PH0030")
            Trace.Flush()

        Catch ex As Exception
            'Can't connect to server just update the fail line
            Trace.WriteLine("PH0050:  Exception.  Updating FailDays")

            Trace.WriteLine("PH0060")
            Trace.Flush()
        End Try
        ' These five user dates of LFile1 are traced whatever the outcome above.
        Trace.WriteLine("PH0121:  " & LFile1.GetUserDate(1))
        Trace.WriteLine("PH0122:  " & LFile1.GetUserDate(2))
        Trace.WriteLine("PH0123:  " & LFile1.GetUserDate(3))
        Trace.WriteLine("PH0124:  " & LFile1.GetUserDate(4))
        Trace.WriteLine("PH0125:  " & LFile1.GetUserDate(5))
        Trace.Flush()

    End Sub
    ''' <summary>
    ''' Chooses LFile1 when its ID is positive, otherwise LFile2, and reads the server's license
    ''' date. That date can only move both expiry dates earlier; it never extends them.
    ''' </summary>
    Public Shared Sub PostDate(ByRef LFile1 As SKCLNET.LFile, ByRef LFile2 As SKCLNET.LFile)
        Dim PID As Integer = LFile1.GetUserNumber(2)
        Dim PID2 As Integer = LFile2.GetUserNumber(2)
        Dim NumberOfLicenses As Integer
        Dim Password As String = LFile1.GetUserString(2)
        Dim Password2 As String = LFile2.GetUserString(2)
        Dim Pword As String

        Dim LicenseDate As DateTime
        Dim LFile As SKCLNET.LFile
        Dim OptionID As Integer
        Dim ProductID As Integer

        Trace.WriteLine("PD0010:  " & PID)
        Trace.WriteLine("PD0020:  " & PID2)
        Trace.Flush()

        If PID > 0 Then
            Trace.WriteLine("PD0030:  License 1.")
            Trace.Flush()
            ' Despite its name, this holds the license ID that Activate stored as user number 2.
            NumberOfLicenses = PID
            Pword = Password
            LFile = LFile1
        ElseIf PID2 > 0 Then
            Trace.WriteLine("PD0030:  License 2.")
            Trace.Flush()
            NumberOfLicenses = PID2
            Pword = Password2
            LFile = LFile2
        Else
            Trace.WriteLine("PD0030:  No license.")
            Trace.Flush()
            Exit Sub
        End If

        Try
            GetPurchaseIDs(NumberOfLicenses, Pword, ProductID, OptionID, LicenseDate)
            Trace.WriteLine("PD0100:  " & LicenseDate)
            Trace.WriteLine("PD0110:  " & LFile.ExpireDateSoft)
            Trace.WriteLine("PD0120:  " & LFile.ExpireDateHard)
            Trace.Flush()

            Dim maxlen As Integer
            ' Product 83992 maps option 6859 to 185, option 6860 to 366, and any other option to
            ' 3653; every other product gets 3653.
            If ProductID = 83992 Then
                If OptionID = 6859 Then
                    maxlen = 185 'BASE750
                ElseIf OptionID = 6860 Then
                    maxlen = 366 'BASE1000
                Else
                    maxlen = 3653
                End If
            Else
                maxlen = 3653 'Everything
            End If
            Trace.WriteLine("PD0145:  " & maxlen & " in license")
            Trace.Flush()

            ' The stored hard expiry is parsed with the current culture. If the server date is
            ' earlier, both soft and hard expiry are set to it; an equal or later date leaves both
            ' unchanged.
            If LicenseDate < DateTime.Parse(LFile.ExpireDateHard) Then
                Trace.WriteLine("PD0150:  Need to adjust expiration")
                Trace.Flush()
                LFile.ExpireDateSoft = LicenseDate
                LFile.ExpireDateHard = LicenseDate
                LFile.ReOpen()
            Else
                Trace.WriteLine("PD0150:  Probably first expiration.")
            End If
        Catch ex As Exception
            Trace.WriteLine("PD0100:  Exception hit.")
            Trace.WriteLine(ex.Message)
            Trace.Flush()
        End Try

        Trace.WriteLine("PD0200:  Done updating date.")
        Trace.Flush()

    End Sub

    ''' <summary>
    ''' Scrapes three values from the returned page text. For each label it finds the next "=",
    ''' skips two characters, and reads up to the next "&lt;"; for example, "Licensed UD4 =
    ''' 83992&lt;br&gt;" yields "83992". UD1 gives the date, UD4 the ProductID and UD5 the OptionID.
    ''' </summary>
    Private Shared Sub GetPurchaseIDs(ByVal LicenseID As String, ByVal Password As String, ByRef ProductID As Integer, ByRef OptionID As Integer, ByRef dlDate As DateTime)

        Trace.WriteLine("P_____:  F3")
        Trace.Flush()

        Dim startindex As Integer
        Dim stopindex As Integer

        Dim web As New System.Net.WebClient()
        ' Both values are URL-escaped, and Nothing is sent as an empty string.
        Dim URL As String = "https://secure.softwarekey.com/solo/customers/getlicenseinfo1.asp?LicenseID=" & Uri.EscapeDataString(If(LicenseID, "")) & "&CustomerPW=" & Uri.EscapeDataString(If(Password, ""))
        Dim stream As Stream = web.OpenRead(URL)
        Dim reader As New StreamReader(stream)
        Dim strResult As String = reader.ReadToEnd

        stream.Close()

        startindex = strResult.IndexOf("Licensed UD1 = ")
        ' If the label is missing, the first IndexOf returns -1 and this call throws
        ' ArgumentOutOfRangeException.
        startindex = strResult.IndexOf("=", startindex)
        startindex += 2

        stopindex = strResult.IndexOf("<", startindex)

        Dim strDate As String = strResult.Substring(startindex, stopindex - startindex)

        startindex = strResult.IndexOf("Licensed UD4 = ")
        startindex = strResult.IndexOf("=", startindex)
        startindex += 2

        stopindex = strResult.IndexOf("<", startindex)

        Dim student As String = strResult.Substring(startindex, stopindex - startindex)

        startindex = strResult.IndexOf("Licensed UD5 = ")
        startindex = strResult.IndexOf("=", startindex)
        startindex += 2

        stopindex = strResult.IndexOf("<", startindex)

        Dim cost As String = strResult.Substring(startindex, stopindex - startindex)

        ' CInt throws on text that is not numeric, and this method does not catch it. PostDate
        ' catches it; Activate does not.
        ProductID = CInt(student)
        OptionID = CInt(cost)
        Try
            Dim provider As System.Globalization.CultureInfo = New System.Globalization.CultureInfo("en-US", True)
            ' The date is read with en-US rules, month first. An unparsable date falls back to the
            ' current time, which would make PostDate pull the expiry date back to now.
            dlDate = DateTime.Parse(strDate, provider, Globalization.DateTimeStyles.NoCurrentDateDefault)
        Catch ex As Exception
            Trace.WriteLine("P_____:  F3 1.6 date exception")
            dlDate = Now()
            Trace.WriteLine("P_____:  F3 using " & dlDate.ToShortDateString())
            Trace.Flush()
        End Try
    End Sub
    Public Shared Sub ShowBuyDialog(ByVal previousActivations As Integer)
        ' Opens the purchase page through the shell with C:\ as the working directory; the return
        ' value is not checked.
        ShellExecute(0, "open", String.Format("http://secure.softwarekey.com/solo/products/b1_product.asp?P={0}", ME4ExcelHardCoded), "", "C:\", 1)
    End Sub

    Public Shared Function BuyNow(ByRef swkey As SKCLNET.LFile, ByRef swkey2 As SKCLNET.LFile, ByRef parent As Form) As Boolean
        Trace.WriteLine("P_____:  F4")
        Trace.Flush()

        ShowBuyDialog(swkey.GetUserNumber(4))
        ' Activate's dialog opens as soon as the page is launched, without waiting for the
        ' purchase to finish.
        Return Activate(swkey, swkey2, parent)
    End Function

    ''' <summary>
    ''' Makes sure the per-user ValraRo key exists, then writes "noTrial" to AlertUser. The key is
    ''' reopened after creation because the first open returned Nothing.
    ''' </summary>
    Public Shared Sub KillSplash()
        Trace.WriteLine("P_____:  F5")
        Trace.Flush()

        Dim adminKey As RegistryKey
        adminKey = Registry.CurrentUser.OpenSubKey("Software\ValraRo\", True)

        If IsNothing(adminKey) Then
            Trace.WriteLine("   ... creating subkey")
            Registry.CurrentUser.CreateSubKey("Software\ValraRo\")
            Trace.WriteLine("   ... created subkey")
            adminKey = Registry.CurrentUser.OpenSubKey("Software\ValraRo\", True)
        End If
        adminKey.SetValue("AlertUser", "noTrial")
    End Sub
    Public Shared Function GetNetLicense() As String
        'From the standard DP key set
        Trace.WriteLine("P_____:  F10")
        Trace.WriteLine("    Attempting to open subkey to get license")
        Trace.Flush()

        Dim NetLicense As String

        Dim adminKey As RegistryKey

        ' Lookup order: per-user key first, then the machine key read-only, and if neither exists
        ' the per-user key is created so that GetValue has a key to read.
        adminKey = Registry.CurrentUser.OpenSubKey("Software\ValraRo\", False)
        'Try the Local Machine as a second chance (especially if running under XP user)
        If IsNothing(adminKey) Then
            Try
                ' The machine-key open sits in a Try, so an access error falls through to creating
                ' the per-user key.
                adminKey = Registry.LocalMachine.OpenSubKey("Software\ValraRo\", False)
            Catch ex As Exception
                'PASS
            End Try
        End If

        If IsNothing(adminKey) Then
            Trace.WriteLine("   ... creating subkey")
            Registry.CurrentUser.CreateSubKey("Software\ValraRo\")
            Trace.WriteLine("   ... created subkey")
            adminKey = Registry.CurrentUser.OpenSubKey("Software\ValraRo\", False)
        End If
        Trace.WriteLine("    Subkey ready")


        Try
            NetLicense = CStr(adminKey.GetValue("netuid"))
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
            Trace.WriteLine(ex.StackTrace)
            NetLicense = ""
        End Try

        Return NetLicense
    End Function
    ''' <summary>
    ''' Uses the same lookup order as GetNetLicense, then decrypts netpwd with the shared key and
    ''' iv. A missing value, an empty value or a decrypt error all return "", because NetPassword
    ''' starts empty.
    ''' </summary>
    Public Shared Function GetNetPassword() As String
        'From the standard DP key set
        Trace.WriteLine("P_____:  F11")
        Trace.WriteLine("    Attempting to open subkey to get license")
        Trace.Flush()
        Trace.WriteLine("    Attempting to open subkey to get password")

        Dim NetPassword As String = ""
        Dim sKey As String

        Dim adminKey As RegistryKey

        adminKey = Registry.CurrentUser.OpenSubKey("Software\ValraRo\", False)
        'Try the Local Machine as a second chance (especially if running under XP user)
        If IsNothing(adminKey) Then
            Try
                adminKey = Registry.LocalMachine.OpenSubKey("Software\ValraRo\", False)
            Catch ex As Exception
                'PASS
            End Try
        End If

        If IsNothing(adminKey) Then
            Trace.WriteLine("   ... creating subkey")
            Registry.CurrentUser.CreateSubKey("Software\ValraRo\")
            Trace.WriteLine("   ... created subkey")
            adminKey = Registry.CurrentUser.OpenSubKey("Software\ValraRo\", False)
        End If
        Trace.WriteLine("    Subkey ready")
        Try
            sKey = CStr(adminKey.GetValue("netpwd"))
            If Not String.IsNullOrEmpty(sKey) Then
                Dim tdes As New MEXL_TripleDES(key, iv)
                NetPassword = tdes.Decrypt(sKey)
            Else
                NetPassword = ""
            End If
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
            Trace.WriteLine(ex.StackTrace)
        End Try
        Return NetPassword
    End Function
    ''' <summary>
    ''' Lookup order here is the machine key first, then the per-user key, then creating the machine
    ''' key. Those creation and open steps sit outside the Try, so a failure there leaves this
    ''' method.
    ''' </summary>
    Public Shared Sub WriteNetPass(ByVal license As String, ByVal password As String, ByVal proxy As String)
        Trace.WriteLine("P_____:  F12")
        Trace.Flush()

        'To the standard DP key set
        Dim clear As String
        Dim Crypt As String
        clear = password
        Dim tdes As New MEXL_TripleDES(key, iv)
        ' Only the password is encrypted; the license ID and proxy are stored as plain strings.
        Crypt = tdes.Encrypt(clear)

        Dim adminKey As RegistryKey

        ' Try to open the final branch.
        Trace.WriteLine("    Attempting to open subkey")
        adminKey = Registry.LocalMachine.OpenSubKey("Software\ValraRo\", True)

        If IsNothing(adminKey) Then
            adminKey = Registry.CurrentUser.OpenSubKey("Software\ValraRo\", True)
        End If
        If IsNothing(adminKey) Then
            Trace.WriteLine("   ... creating subkey")
            Registry.LocalMachine.CreateSubKey("Software\ValraRo\")
            Trace.WriteLine("   ... created subkey")
            adminKey = Registry.LocalMachine.OpenSubKey("Software\ValraRo\", True)
        End If
        Trace.WriteLine("    Subkey ready")
        Try
            adminKey.SetValue("netpwd", Crypt)
            adminKey.SetValue("netuid", license)
            ' An empty proxy writes nothing, so any proxy stored earlier stays in place.
            If Not String.IsNullOrEmpty(proxy) Then
                adminKey.SetValue("proxy", proxy)
            End If
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
            Trace.WriteLine(ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Reads only the per-user key with no machine-key fallback, unlike GetNetLicense and
    ''' GetNetPassword; a proxy that WriteNetPass put under the machine key is not seen here.
    ''' </summary>
    Public Shared Function GetNetProxy() As String
        'From the standard DP key set
        Trace.WriteLine("P_____:  F13")
        Trace.Flush()

        Dim proxy As String
        Dim adminKey As RegistryKey

        ' Try to open the final branch.
        Trace.WriteLine("    Attempting to open subkey to get license")
        adminKey = Registry.CurrentUser.OpenSubKey("Software\ValraRo\", False)
        If IsNothing(adminKey) Then
            Trace.WriteLine("   ... creating subkey")
            Registry.CurrentUser.CreateSubKey("Software\ValraRo\")
            Trace.WriteLine("   ... created subkey")
            adminKey = Registry.CurrentUser.OpenSubKey("Software\ValraRo\", False)
        End If
        Trace.WriteLine("    Subkey ready")
        Try
            proxy = CStr(adminKey.GetValue("proxy"))
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
            Trace.WriteLine(ex.StackTrace)
            proxy = ""
        End Try
        Return proxy
    End Function
End Class
