Imports Microsoft.Win32
Imports System.IO
Imports System.Runtime.InteropServices
Imports IWshRuntimeLibrary 'Needed to create shortcuts

''' <summary>
''' Dialog that installs the sample data files into a chosen folder, adds Start-menu shortcuts and
''' repairs the add-in load settings on both OK and Cancel.
''' </summary>
Public Class frmInstallSamples

    'Read the command line arguments free-form separated by spaces.
    'returns an array of strings, one for each non-white-space separated
    '"word" on the command line, including the command name as the first argument.
    Function GetCommandLineArgs() As String()
        ' Command() gives only the text after the program name, so runs of spaces produce empty
        ' entries and an empty command line gives one empty string.
        Const SpaceString As String = " "
        Dim CmdArgs() As String

        Dim CmdLine As String

        'Get the raw CmdLine
        CmdLine = Microsoft.VisualBasic.Command()

        'Split the words in CmdLine at the spaces, into a string array: CmdArgs()
        CmdArgs = CmdLine.Split(SpaceString.ToCharArray)

        'return the value
        GetCommandLineArgs = CmdArgs
    End Function

    Private regParent As String = "Software\ValraRo\"
    Private regSubkey As String = "ME Samples"


    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region " Startup and Shutdown Code "

    Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBrowse.Click
        ' Only OK replaces the path, so cancelling the browser keeps whatever was typed.
        If dlgBrowser.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            txtPath.Text = dlgBrowser.SelectedPath
        End If
    End Sub


    'Run arbitrary code when this form becomes visible
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)

        Dim args() As String = GetCommandLineArgs()

        ' /cplicloc: only copy the licence location, then end before the window is shown.
        If Array.IndexOf(args, "/cplicloc") >= 0 Then
            CopyLicenseLocation()
            Me.Close()
            Exit Sub
        End If

        Label1.Text = "Marketing Engineering comes with several data files, and interactive spreadsheets.  Please select a location for these files."

        'Set some convenient default paths
        Dim commondocs As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        Try
            Dim myRegKey As RegistryKey
            ' Falls back to the personal Documents folder only if opening the key throws.
            myRegKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\explorer\Shell Folders", False)

            If Not (IsNothing(myRegKey)) Then
                commondocs = myRegKey.GetValue("Common Documents", commondocs)
            End If
        Catch ex As Exception
            commondocs = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        End Try

        txtPath.Text = commondocs & Path.DirectorySeparatorChar & "My Marketing Engineering v2.0"
        dlgBrowser.SelectedPath = commondocs

        'Warn the user about Excel
        Dim el() As Process = Process.GetProcessesByName("EXCEL")
        ' The process name is matched without the .exe extension.
        If el.Length > 0 Then
            MessageBox.Show("This software's menu will not appear on any copies of Excel that are already open.  Please restart Excel for full functionality.", "Alert", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Sub

    ''' <summary>
    ''' The add-in writes the licence file's location under HKCU and starts this program elevated with
    ''' /cplicloc, because the licence code reads the location from HKLM.
    ''' </summary>
    Private Sub CopyLicenseLocation()
        Try
            Dim userKey As RegistryKey = Registry.CurrentUser.OpenSubKey(InstallInfo.GetRegPath(), False)
            If IsNothing(userKey) Then
                Trace.WriteLine("IS:CLL00100:  No HKCU\" & InstallInfo.GetRegPath() & " key, nothing to copy.")
                Exit Sub
            End If
            Dim licLoc As Object = userKey.GetValue(InstallInfo.cstrLicenseLocation, Nothing)
            userKey.Close()
            If IsNothing(licLoc) Then
                Trace.WriteLine("IS:CLL00200:  No " & InstallInfo.cstrLicenseLocation & " value, nothing to copy.")
                Exit Sub
            End If

            Dim machineKey As RegistryKey = Registry.LocalMachine.CreateSubKey(InstallInfo.GetRegPath())
            machineKey.SetValue(InstallInfo.cstrLicenseLocation, licLoc)
            machineKey.Close()
            Trace.WriteLine("IS:CLL00300:  copied " & CStr(licLoc) & " to HKLM\" & InstallInfo.GetRegPath() & InstallInfo.cstrLicenseLocation)
        Catch ex As Exception
            Trace.WriteLine("IS:CLL00400:  " & ex.Message)
        End Try
    End Sub

#End Region

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Dim regKey As String = regParent & regSubkey
        Dim Info As New InstallInfo()
        Dim frmDialog As New frmOverwrite


        'Copy all of the installation files to the specified
        Dim InstallPath As String = InstallInfo.GetPath
        Dim exists As Boolean = False

        ' The trailing separator lets later concatenations such as dir + "mymedir.exe" land inside
        ' the folder.
        Dim dir As String = txtPath.Text & Path.DirectorySeparatorChar

        If Not (Directory.Exists(dir)) Then
            If MessageBox.Show(dir & " does not exist.  Create it?", "Select Directory for Marketing Engineering Data Files", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                Directory.CreateDirectory(dir)
            Else 'Retry
                ' The form stays open so another path can be chosen.
                Exit Sub
            End If
        End If

        'Create a shortcut to the data directory
        Dim filePath As String = Environment.GetFolderPath(Environment.SpecialFolder.StartMenu)
        filePath += "\Programs\Marketing Engineering for Excel"
        If Not Directory.Exists(filePath) Then
            'This should never happen; the main setup should make this folder.
            MessageBox.Show(String.Format("Installation problem: {0} does not exist.  Attempting to continue.", filePath))
            Directory.CreateDirectory(filePath)
        End If

        Dim filedir As New DirectoryInfo(filePath)
        ' Only the read-only flag is cleared; other attributes are kept.
        filedir.Attributes = filedir.Attributes And Not FileAttributes.ReadOnly

        'This section runs Windows scripting code using the COM libraries to create a shortcut
        Dim WshShell As IWshRuntimeLibrary.WshShell = New WshShellClass
        Dim MyShortcut As WshShortcut = CType(WshShell.CreateShortcut(filePath & "\My Marketing Engineering.lnk"), WshShortcut)
        ' Set the shortcut to its default location
        MyShortcut.TargetPath = dir
        MyShortcut.Save()

        'Create a shortcut to the ME for Excel website
        MyShortcut = CType(WshShell.CreateShortcut(filePath & "\Marketing Engineering for Excel Website.lnk"), WshShortcut)

        ' Set the shortcut to its default location
        MyShortcut.TargetPath = "http://www.valraro.biz/"
        ' The number after the comma selects icon index 14 inside the DLL.
        MyShortcut.IconLocation = "%SystemRoot%\system32\SHELL32.dll, 14"
        MyShortcut.Save()


        'Once all that other lot of code above was executed, it's time to extract all the installing files to the desired location.

        ' True ends the loop, either after a run or on Cancel; Retry sets it False to run again.
        Dim retry As Boolean = False

        'Copy the self-extracting archive into the target directory and run it there, offering a retry if either fails.
        Do
            Dim myProcess As New System.Diagnostics.Process
            myProcess.StartInfo.FileName = dir + "mymedir.exe"
            myProcess.StartInfo.WorkingDirectory = dir
            myProcess.StartInfo.Arguments = "/Y"
            ' CreateNoWindow only takes effect when UseShellExecute is False.
            myProcess.StartInfo.UseShellExecute = False
            myProcess.StartInfo.CreateNoWindow = True
            Try
                File.Copy(InstallInfo.GetPath() + "mymedir.exe", dir + "mymedir.exe", True)
                myProcess.Start()
                ' The archive is deleted only after it exits, whatever its exit code.
                myProcess.WaitForExit()
                retry = True

                'Remove the archive once it has been extracted
                File.Delete(dir + "mymedir.exe")

            Catch ex As Exception
                ' Cancel still leaves the loop and finishes as OK.
                If MessageBox.Show(ex.Message, "Error", MessageBoxButtons.RetryCancel, MessageBoxIcon.Error) = DialogResult.Retry Then
                    retry = False
                Else
                    retry = True
                End If
            End Try

        Loop Until retry

        Me.DialogResult = DialogResult.OK
        RegFixer.FixLoadBehavior()
        RegFixer.FixResiliency()
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Same repairs as OK, so they run even when nothing is installed.
        RegFixer.FixLoadBehavior()
        RegFixer.FixResiliency()
        Me.Close()
    End Sub
End Class
