Imports System.Configuration.Install
Imports System.Diagnostics
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports InstallLibrary
Imports Microsoft.Win32

' 004_InstallSamples (frmInstallSamples and its /cplicloc switch) and 001_InstallLibrary's installer.
Public Class InstallTests

    Private Const LoadBLoc As String = "SOFTWARE\Microsoft\Office\Excel\AddIns\ME4XL.Connect"
    Private Const ResiLoc As String = "SOFTWARE\Microsoft\Office\12.0\Excel\Resiliency"
    Private Shared ReadOnly ShortcutDir As String = Environment.GetFolderPath(Environment.SpecialFolder.StartMenu) & "\Programs\Marketing Engineering for Excel\"

    ' Opens frmInstallSamples as the program does, types the folder and clicks the named button;
    ' the driver answers the message boxes queued on it.
    Private Shared Sub ClickOnInstallSamples(ByVal folder As String, ByVal button As String)
        Using frm As New InstallSamples.frmInstallSamples()
            frm.Show()
            UiDriver.Find(Of TextBox)(frm, "txtPath").Text = folder
            UiDriver.Find(Of Button)(frm, button).PerformClick()
        End Using
    End Sub

    ' The add-in's HKCU entry as a repair finds it: present but not loading, with a crash record;
    ' and the Start-menu folder the main setup makes.
    Private Shared Sub SeedAddInRegistry()
        Directory.CreateDirectory(ShortcutDir)
        Using k = Registry.CurrentUser.CreateSubKey(LoadBLoc)
            k.SetValue("LoadBehavior", 0)
        End Using
        Registry.CurrentUser.CreateSubKey(ResiLoc).Close()
    End Sub

    Private Shared Sub AssertAddInRegistryFixed()
        Using k = Registry.CurrentUser.OpenSubKey(LoadBLoc)
            Assert.Equal(3, CInt(k.GetValue("LoadBehavior")))
        End Using
        Assert.Null(Registry.CurrentUser.OpenSubKey(ResiLoc))
    End Sub

    Private Shared Sub CleanUp(ByVal folder As String)
        Registry.CurrentUser.DeleteSubKeyTree(LoadBLoc, False)
        File.Delete(ShortcutDir & "My Marketing Engineering.lnk")
        File.Delete(ShortcutDir & "Marketing Engineering for Excel Website.lnk")
        If Directory.Exists(folder) Then Directory.Delete(folder, True)
    End Sub

    <DllImport("libc")> Private Shared Function open(ByVal path As String, ByVal flags As Integer, ByVal mode As Integer) As Integer
    End Function
    <DllImport("libc")> Private Shared Function dup(ByVal fd As Integer) As Integer
    End Function
    <DllImport("libc")> Private Shared Function dup2(ByVal fd As Integer, ByVal fd2 As Integer) As Integer
    End Function
    <DllImport("libc")> Private Shared Function close(ByVal fd As Integer) As Integer
    End Function

    ' Runs act with this process's standard output, which a program it starts writes to, going
    ' into a file; returns what was written there.
    Private Shared Function Output(ByVal act As Action) As String
        Dim file = Path.GetTempFileName()
        Dim saved = dup(1), fd = open(file, &H241, &H1B6)   ' O_WRONLY | O_CREAT | O_TRUNC, 0666
        dup2(fd, 1)
        Try
            act()
        Finally
            dup2(saved, 1)
            close(fd)
            close(saved)
        End Try
        Return IO.File.ReadAllText(file)
    End Function

    Private Shared Function NewFolder() As String
        Return Path.Combine(Path.GetTempPath(), "mesamples" & Guid.NewGuid().ToString("N"))
    End Function

    <Fact>
    Public Sub InstallCreatesTheFolderAndShortcutsAndFixesTheRegistry()
        Dim folder = NewFolder()
        SeedAddInRegistry()
        Try
            Dim archiveSaid As String
            Using ui As New UiDriver()
                ui.AnswerMessage("Yes")
                archiveSaid = Output(Sub() ClickOnInstallSamples(folder, "btnOK"))
                Assert.Equal(0, ui.Pending)
                Assert.Single(ui.Messages)
                Assert.EndsWith(folder & "/ does not exist.  Create it?", ui.Messages(0))
            End Using
            Assert.True(Directory.Exists(folder))
            Assert.False(File.Exists(Path.Combine(folder, "mymedir.exe")))   ' copied, run, removed
            ' The archive ran /Y in the chosen folder.
            Assert.Contains("mymedir.exe /Y: ", archiveSaid)
            Assert.Contains("unpacked into " & folder, archiveSaid)
            Assert.Equal("TargetPath=" & folder & "/", File.ReadAllLines(ShortcutDir & "My Marketing Engineering.lnk")(0))
            Assert.Equal("TargetPath=http://www.valraro.biz/", File.ReadAllLines(ShortcutDir & "Marketing Engineering for Excel Website.lnk")(0))
            AssertAddInRegistryFixed()
        Finally
            CleanUp(folder)
        End Try
    End Sub

    <Fact>
    Public Sub DoNotInstallOnlyFixesTheRegistry()
        Dim folder = NewFolder()
        SeedAddInRegistry()
        Try
            Using ui As New UiDriver()
                ClickOnInstallSamples(folder, "btnCancel")
                Assert.Empty(ui.Messages)
            End Using
            Assert.False(Directory.Exists(folder))
            AssertAddInRegistryFixed()
        Finally
            CleanUp(folder)
        End Try
    End Sub

    ' The archive is copied inside the retry loop, so a folder that can't be written shows the
    ' code's Error box (Retry/Cancel) instead of ending the click with an unhandled exception.
    <Fact>
    Public Sub UnwritableFolderGetsTheErrorMessage()
        SeedAddInRegistry()
        Try
            Using ui As New UiDriver()
                ui.AnswerMessage("Cancel")
                ClickOnInstallSamples("/sys", "btnOK")
                Assert.Equal(0, ui.Pending)
                Assert.Contains("/sys/mymedir.exe", Assert.Single(ui.Messages))
            End Using
        Finally
            CleanUp("")
        End Try
    End Sub

    ' The add-in writes the licence location under HKCU and starts InstallSamples.exe /cplicloc;
    ' the program copies it to HKLM and ends without a window. Run with a registry of its own.
    <Fact>
    Public Sub CplicLocCopiesTheLicenceLocationAndExits()
        Dim home = NewFolder()
        Dim machine = Path.Combine(home, "machine")
        Dim userValues = Path.Combine(home, ".mono", "registry", "CurrentUser", "software", "valraro", "values.xml")
        Directory.CreateDirectory(Path.GetDirectoryName(userValues))
        File.WriteAllText(userValues, "<values><value name=""LicenseLocation"" type=""string"">/srv/licences/LicenseFile.xml</value></values>")
        Try
            Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(InstallInfo.GetPath(), "InstallSamples.exe") & """ /cplicloc")
            psi.UseShellExecute = False
            psi.EnvironmentVariables("HOME") = home
            psi.EnvironmentVariables("MONO_REGISTRY_PATH") = machine
            Using p = Process.Start(psi)
                Assert.True(p.WaitForExit(60000))
                Assert.Equal(0, p.ExitCode)
            End Using

            Dim machineValues = File.ReadAllText(Path.Combine(machine, "LocalMachine", "software", "valraro", "values.xml"))
            Assert.Contains("name=""LicenseLocation""", machineValues)
            Assert.Contains(">/srv/licences/LicenseFile.xml<", machineValues)
        Finally
            Directory.Delete(home, True)
        End Try
    End Sub

    ' InstallUtil's way: Context parameter Message = target folder, then Install and Commit. The
    ' me4xlskl.exe step is retried like the mymedir.exe step when it can't start (three tries).
    <Fact>
    Public Sub InstallerCreatesTheFolderAndRunsBothPrograms()
        Dim folder = NewFolder()
        Dim inst As New ME4XLInstaller()
        inst.Context = New InstallContext()
        inst.Context.Parameters("Message") = folder & "/"
        Dim state As New Hashtable()
        Try
            Dim sklBuilt = File.Exists(InstallInfo.GetPath() & "me4xlskl.exe")
            Using ui As New UiDriver()
                If Not sklBuilt Then
                    For i = 1 To 3
                        ui.AnswerMessage("OK")
                    Next
                End If
                inst.Install(state)
                inst.Commit(state)

                Assert.True(Directory.Exists(folder))
                Assert.False(File.Exists(Path.Combine(folder, "mymedir.exe")))   ' copied, run, removed
                If sklBuilt Then
                    Assert.Empty(ui.Messages)
                Else
                    Assert.Equal(3, ui.Messages.Count)
                    Assert.All(ui.Messages, Sub(m) Assert.Contains("Exception-B", m))
                End If
            End Using
        Finally
            If Directory.Exists(folder) Then Directory.Delete(folder, True)
        End Try
    End Sub

End Class
