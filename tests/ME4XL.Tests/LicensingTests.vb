Imports System.Diagnostics
Imports System.Reflection
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Excel = Microsoft.Office.Interop.Excel

' The licence check at the add-in's start, the About dialog's Activate Online / Activate Manually /
' Buy Now (opened from Connect's About handler), and 006_ME4XLSKL's start. The licensing stand-in
' refuses everything, so every path must end refused.
Public Class LicensingTests

    Private Shared ReadOnly TrialFile As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "TrialLicenseFile.xml")

    ' Starts the add-in as the host does. The licence check shows frmAboutMEXL once; onAbout runs
    ' on it and then OK closes it.
    Private Shared Function StartAddIn(ByVal ui As UiDriver, ByVal onAbout As Action(Of Form)) As ME4XL.Connect
        ' Creates the machine key under Software, or opens it if it exists, and closes it at once,
        ' so the key is there before OnConnection runs.
        Registry.LocalMachine.CreateSubKey("Software\ValraRo\").Close()
        ' The answer is queued before OnConnection because the dialog appears during it. onAbout
        ' reads the form while it is open, and btnOK then closes it so the start can go on.
        ui.AnswerNamed("frmAboutMEXL", Sub(f)
                                           onAbout(f)
                                           UiDriver.Find(Of Button)(f, "btnOK").PerformClick()
                                       End Sub)
        Dim addIn As New ME4XL.Connect()
        Dim custom As Array = New Object() {}
        ' A new Excel Application serves as the host, and ext_cm_Startup is the start mode under
        ' which the licence check shows frmAboutMEXL.
        addIn.OnConnection(New Excel.Application(), Extensibility.ext_ConnectMode.ext_cm_Startup, Nothing, custom)
        Return addIn
    End Function

    Private Shared Sub StopAddIn(ByVal addIn As ME4XL.Connect)
        Dim custom As Array = New Object() {}
        ' Each test calls this inside its Using block, so the add-in is closed while the UiDriver
        ' still answers dialogs.
        addIn.OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_UserClosed, custom)
    End Sub

    ' frmAboutMEXL as "About" on the add-in's menu opens it: the named button is clicked (after the
    ' timer's tick, so the dialogs it opens are answered by the answers queued next) and then OK.
    Private Shared Sub AnswerAbout(ByVal ui As UiDriver, ByVal button As String)
        ' An exception from the named button is not thrown inside the form's message loop. It is
        ' kept in clickError for ClickAbout to rethrow, and btnOK is clicked even then, so the
        ' About dialog always closes.
        ui.AnswerNamed("frmAboutMEXL", Sub(f) f.BeginInvoke(New MethodInvoker(Sub()
                                                                                  Try
                                                                                      UiDriver.Find(Of Button)(f, button).PerformClick()
                                                                                  Catch ex As Exception
                                                                                      clickError = ex
                                                                                  End Try
                                                                                  UiDriver.Find(Of Button)(f, "btnOK").PerformClick()
                                                                              End Sub)))
    End Sub

    ''' <summary>
    ''' Shared between AnswerAbout's deferred click and ClickAbout. ClickAbout clears it before
    ''' invoking the handler and reads it afterwards, so it holds the error of one About click at a
    ''' time.
    ''' </summary>
    Private Shared clickError As Exception

    ' Connect's handler of "About" on the add-in's menu; fails with what the click above threw.
    Private Shared Sub ClickAbout(ByVal addIn As ME4XL.Connect)
        clickError = Nothing
        ' The handler is private, so it is reached by reflection. It gets a Nothing control and
        ' False for the cancel flag, in the shape of a command bar button's Click arguments.
        GetType(ME4XL.Connect).GetMethod("mexlAboutButton_Click", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(addIn, New Object() {Nothing, False})
        ' The inner exception keeps what the button threw, so a failure points at the activation
        ' code rather than at this helper.
        If clickError IsNot Nothing Then Throw New Exception("The click failed", clickError)
    End Sub

    ' Fills an activation form, clicks Activate, and after the message it shows, Cancel; saveAs
    ' answers the licence path dialog that a network licence ID opens first.
    Private Shared Sub Activate(ByVal ui As UiDriver, ByVal formName As String, ByVal fields As Dictionary(Of String, String), Optional ByVal saveAs As Action(Of Form) = Nothing)
        ' Fields are set by control name and Activate is clicked. PerformClick runs the handler
        ' synchronously, so Cancel is clicked only after the message the activation shows has been
        ' answered.
        ui.AnswerNamed(formName, Sub(f) f.BeginInvoke(New MethodInvoker(Sub()
                                                                            For Each kv In fields
                                                                                ' Find(Of Control) lets a field be any control whose
                                                                                ' Text can be set.
                                                                                UiDriver.Find(Of Control)(f, kv.Key).Text = kv.Value
                                                                            Next
                                                                            UiDriver.Find(Of Button)(f, "btnActivate").PerformClick()
                                                                            UiDriver.Find(Of Button)(f, "btnCancel").PerformClick()
                                                                        End Sub)))
        ' The save-as answer is queued only when a network licence ID is expected. The message
        ' answer below is queued in every case.
        If saveAs IsNot Nothing Then ui.AnswerNamed("frmLicenseSaveAs", saveAs)
        ' One message answer, for the refusal that the activation shows; the test reads its text
        ' back from ui.Messages.
        ui.AnswerMessage()
    End Sub

    <Fact>
    Public Sub StartupShowsTheRefusedLicenceAndOffersActivation()
        ' status and offered are filled inside the dialog callback while the form is open, and
        ' checked after the UiDriver is disposed.
        Dim status As String = Nothing
        Dim offered As New List(Of Boolean)
        Using ui As New UiDriver()
            Dim addIn = StartAddIn(ui, Sub(f)
                                           status = UiDriver.Find(Of TextBox)(f, "txtAboutDolphin").Text
                                           For Each b In {"btnActivateOnline", "btnActivateManually", "btnBuyNow"}
                                               offered.Add(UiDriver.Find(Of Button)(f, b).Enabled)
                                           Next
                                       End Sub)
            StopAddIn(addIn)
        End Using
        ' The status text carries both the expired trial and the invalid licence file, since every
        ' licence is refused.
        Assert.Contains("Trial license Expired.", status)
        Assert.Contains("Invalid.  The license file ", status)
        ' All three activation buttons stay enabled even with every licence refused.
        Assert.Equal({True, True, True}, offered)
        Assert.False(File.Exists(TrialFile))
    End Sub

    <Fact>
    Public Sub ActivateOnlineEndsInTheRefusal()
        Using ui As New UiDriver()
            ' An empty callback, so the About dialog shown at start is only closed with OK.
            Dim addIn = StartAddIn(ui, Sub(f)
                                       End Sub)
            ' AnswerAbout and Activate only queue answers; nothing runs until ClickAbout opens the
            ' About dialog.
            AnswerAbout(ui, "btnActivateOnline")
            Activate(ui, "SWKfrmActivateOnline", New Dictionary(Of String, String) From {{"txtLicenseID", "123456"}, {"txtPassword", "pass word"}, {"txtEmail", "user@example.com"}})
            ClickAbout(addIn)
            StopAddIn(addIn)
            ' A Pending count of 0 means every queued answer was used, so each expected dialog did
            ' appear.
            Assert.Equal(0, ui.Pending)
            ' Single also requires that exactly one message was shown; the error carries code (3)
            ' and the licence ID typed in.
            Assert.Contains("The license was not activated.  Error: (3)The license server refused to activate license ID 123456.", ui.Messages.Single())
        End Using
    End Sub

    ' A network licence ID ("U" and digits) asks first where the shared licence file lies; the
    ' add-in then starts InstallSamples.exe /cplicloc from its own folder, which copies that
    ' location to HKLM (here a machine registry of the test's own), and activation goes on.
    <Fact>
    Public Sub NetworkLicenceIdHasItsLocationCopiedToTheMachine()
        ' A fresh folder for each run, so values left by earlier runs cannot satisfy the check
        ' below.
        Dim machine = Path.Combine(Path.GetTempPath(), "machine" & Guid.NewGuid().ToString("N"))
        Dim location As String = Nothing
        ' Set before the add-in starts, so InstallSamples.exe inherits it as a child process and
        ' writes HKLM into this folder.
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", machine)
        Try
            Using ui As New UiDriver()
                Dim addIn = StartAddIn(ui, Sub(f)
                                           End Sub)
                AnswerAbout(ui, "btnActivateOnline")
                Activate(ui, "SWKfrmActivateOnline", New Dictionary(Of String, String) From {{"txtLicenseID", "U12345"}, {"txtPassword", "pass word"}, {"txtEmail", "user@example.com"}},
                         Sub(f)
                             ' The path that frmLicenseSaveAs offers is recorded as shown and
                             ' accepted with OK. It is the value later looked for in the machine
                             ' registry.
                             location = UiDriver.Find(Of TextBox)(f, "txtSavePath").Text
                             UiDriver.Find(Of Button)(f, "btnOK").PerformClick()
                         End Sub)
                ClickAbout(addIn)
                StopAddIn(addIn)
                Assert.Equal(0, ui.Pending)
                ' The refusal names 12345, so the leading U of the typed ID is not part of the ID
                ' sent for activation.
                Assert.Contains("The license server refused to activate license ID 12345.", ui.Messages.Single())
            End Using
            ' The registry under that folder keeps each key's values in a values.xml with
            ' lower-case key folders. The location must appear as the whole text of an element,
            ' between > and <.
            Assert.Contains(">" & location & "<", File.ReadAllText(Path.Combine(machine, "LocalMachine", "software", "valraro", "values.xml")))
        Finally
            ' Cleared in Finally, so later code uses the usual registry even when an assertion
            ' fails.
            Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Nothing)
            ' The licence location is also written under the user's key and is removed here. The
            ' False argument keeps a missing value from throwing.
            Registry.CurrentUser.OpenSubKey(ME4XL.InstallInfo.GetRegPath, True).DeleteValue("LicenseLocation", False)
        End Try
    End Sub

    <Fact>
    Public Sub ActivateManuallyShowsThePageAndEndsInTheRefusal()
        Dim page As String = Nothing
        Using ui As New UiDriver()
            Dim addIn = StartAddIn(ui, Sub(f)
                                       End Sub)
            AnswerAbout(ui, "btnActivateManually")
            ui.AnswerNamed("SWKfrmActivateManually", Sub(f)
                                                         ' The link is read in the synchronous part of the
                                                         ' callback, while the form is still open and before
                                                         ' the deferred clicks close it.
                                                         page = UiDriver.Find(Of LinkLabel)(f, "lnkActivationUrl").Text
                                                         f.BeginInvoke(New MethodInvoker(Sub()
                                                                                             UiDriver.Find(Of TextBox)(f, "txtLicenseID").Text = "123456"
                                                                                             UiDriver.Find(Of TextBox)(f, "txtActivationCode").Text = "ABCD-EFGH-1234"
                                                                                             UiDriver.Find(Of Button)(f, "btnActivate").PerformClick()
                                                                                             UiDriver.Find(Of Button)(f, "btnCancel").PerformClick()
                                                                                         End Sub))
                                                     End Sub)
            ' The only message is the refusal of the activation code.
            ui.AnswerMessage()
            ClickAbout(addIn)
            StopAddIn(addIn)
            Assert.Equal(0, ui.Pending)
            Assert.Contains("The license was not activated.  Error: (3)The license server refused the activation code for license ID 123456.", ui.Messages.Single())
        End Using
        Assert.Equal("https://secure.softwarekey.com/solo/customers/ManualRequest.aspx", page)
    End Sub

    <Fact>
    Public Sub BuyNowOpensTheBuyPage()
        ' A desktop opener that writes down what it was given.
        Dim dir = Path.Combine(Path.GetTempPath(), "opener" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Dim opened = Path.Combine(dir, "opened.txt")
        ' The output path is single-quoted in the script, so spaces in the temporary folder do not
        ' split it; echo writes the first argument followed by a newline.
        File.WriteAllText(Path.Combine(dir, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" > '" & opened & "'" & vbLf)
        ' The script must be executable for the PATH lookup to run it. WaitForExit makes sure
        ' chmod has finished before the add-in starts.
        Process.Start("chmod", "+x " & Path.Combine(dir, "xdg-open")).WaitForExit()
        Dim oldPath = Environment.GetEnvironmentVariable("PATH")
        ' PATH entries are colon-separated; putting the new folder first makes this xdg-open win
        ' over any other.
        Environment.SetEnvironmentVariable("PATH", dir & ":" & oldPath)
        Try
            Using ui As New UiDriver()
                Dim addIn = StartAddIn(ui, Sub(f)
                                           End Sub)
                AnswerAbout(ui, "btnBuyNow")
                ClickAbout(addIn)
                StopAddIn(addIn)
            End Using
            ' The opener runs as a separate process and may write after the add-in has stopped. Up
            ' to 50 tries of 100 ms, about 5 seconds, wait for non-empty content.
            For i = 1 To 50
                If File.Exists(opened) AndAlso File.ReadAllText(opened) <> "" Then Exit For
                Threading.Thread.Sleep(100)
            Next
            ' Trim removes the newline that echo appends.
            Assert.Equal("http://secure.softwarekey.com/solo/products/b1_product.asp?P=262816", File.ReadAllText(opened).Trim())
        Finally
            ' Restores PATH and deletes the script folder even when the assertion fails.
            Environment.SetEnvironmentVariable("PATH", oldPath)
            Directory.Delete(dir, True)
        End Try
    End Sub

    ' 006_ME4XLSKL's start command: it ends without error and without creating a trial.
    <Fact>
    Public Sub SetupProgramCreatesNoTrial()
        Dim exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "me4xlskl.exe")
        ' Runs the program under mono with its path quoted. Standard error is redirected so that
        ' its text can become the failure message.
        Dim psi As New ProcessStartInfo("mono", """" & exe & """") With {.UseShellExecute = False, .RedirectStandardError = True}
        ' MONO_IOMAP=all makes Mono, in the child only, tolerate case and separator differences in
        ' file paths.
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p = Process.Start(psi)
            ' Reading standard error to the end before WaitForExit keeps a full pipe from blocking
            ' the child.
            Dim err = p.StandardError.ReadToEnd()
            p.WaitForExit()
            ' On a non-zero exit code, the captured error text is the assertion's message.
            Assert.True(p.ExitCode = 0, err)
        End Using
        Assert.False(File.Exists(TrialFile))
    End Sub

End Class
