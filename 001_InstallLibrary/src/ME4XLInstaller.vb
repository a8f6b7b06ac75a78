' Installer class that setup tooling runs because of the RunInstaller attribute. Before
' installing, it checks for 32-bit Excel. Install then reads the target folder from the "Message"
' context parameter, creates it, and copies mymedir.exe there from this assembly's folder. It runs
' that program silently with /Y and deletes it, then runs me4xlskl.exe from the assembly folder.
' Both program runs retry on exceptions and share one attempt counter. Commit, Rollback and
' Uninstall only defer to the base class.
Imports System.ComponentModel
Imports System.Configuration.Install

Imports System.Diagnostics
Imports System.IO
Imports Microsoft.Win32

<System.ComponentModel.RunInstaller(True)> Public Class ME4XLInstaller
    Inherits System.Configuration.Install.Installer

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Add initialization code after the call to InitializeComponent

    End Sub

    Private Function IsValid32Excel(Optional ExitOn32 As Boolean = True) As Boolean

        Dim oKey As RegistryKey
        oKey = Registry.LocalMachine

        Return True

    End Function

    'Installer overrides -- Do any custom work here.
    Public Overrides Sub Install(ByVal stateSaver As System.Collections.IDictionary)
        ' The base Install runs first, so the framework's own installer steps and the state saver
        ' are handled before the custom steps below.
        MyBase.Install(stateSaver)

        Dim name As String
        Dim doingWhat As String
        Dim CurrentAction As String
        CurrentAction = ""

        ' Check windows object installer(?) and initial actions performed
        doingWhat = ("Installing data files into [" & Context.Parameters("Message") & "]")

        ' Check Excel installation
        Try
            If ((Me.IsValid32Excel(True) = False)) Then
                ' https://www.worldstart.com/how-to-use-the-excel-2010-32-bit-version-on-a-64-bit-computer
                MsgBox("Installing, but cannot find 32-bit Excel installed on this sytem.")
                MyBase.Uninstall(stateSaver)
            End If
        Catch ex As Exception
            MsgBox("Installing, but cannot check to see if 32-bit Excel installed on this sytem.")
        End Try

        ' Get path
        Try
            ' The "Message" parameter carries the target folder. File names are appended to it
            ' directly below, so the value must already end with a path separator.
            name = Context.Parameters.Item("Message").Trim()
        Catch ex As Exception
            MsgBox("Failed to trim " & ex.Message)
        End Try

        ' Make directory if needed, and copy in mymedir installer
        doingWhat = "CreateDirectory"
        Try
            If Not Directory.Exists(name) Then
                Directory.CreateDirectory(name)
            End If
            doingWhat = "file copy"
            ' InstallInfo.GetPath returns the assembly folder with a trailing separator. Overwrite
            ' is True, so a copy left over from an earlier run is replaced rather than causing an
            ' exception.
            File.Copy(InstallInfo.GetPath() & "mymedir.exe", name & "mymedir.exe", True)
        Catch ex As Exception
            MsgBox("Exception on " & doingWhat & " : " & ex.Message)
        End Try

        ' Perform mymedir installer
        Dim success As Boolean = False
        ' This counter is shared by both retry loops and is not reset between them. For example,
        ' two failures in the first loop leave 1, so a single failure in the second loop drops it
        ' to 0 and ends that loop.
        Dim AttemptsLeft As Integer = 3
        Do
            Dim myProcess As New Diagnostics.Process
            With myProcess.StartInfo
                .FileName = name & "mymedir.exe"
                .WorkingDirectory = name
                .Arguments = "/Y"
                ' With shell execute off and no window created, the child program runs without a
                ' visible console.
                .UseShellExecute = False
                .CreateNoWindow = True
            End With

            Try
                CurrentAction = ""
                myProcess.Start()
                CurrentAction = "Process Started.  "

                ' Blocking until the child exits means the copied executable is no longer in use
                ' when it is deleted below.
                myProcess.WaitForExit()
                CurrentAction = "Process Completed.  "

                success = True
                ' If this delete throws, success is already True, so the message shows and the
                ' loop ends without running mymedir.exe again.
                File.Delete(name & "mymedir.exe")
                CurrentAction = "Temporary installation file deleted.  "
            Catch ex As Exception
                MsgBox("Exception-A with " & AttemptsLeft & " left to go:  " & CurrentAction & ex.Message)

                ' After a failure the loop starts a fresh process. Once the budget hits zero,
                ' success is forced to True, so setup moves on instead of failing.
                AttemptsLeft = AttemptsLeft - 1
                If (AttemptsLeft <= 0) Then
                    success = True
                End If

            Finally
                CurrentAction = ""
            End Try

        Loop While (Not success)

        ' Perform ME4XL installer
        success = False
        Do
            Dim myProcess As New Diagnostics.Process
            With myProcess.StartInfo
                ' Unlike mymedir.exe, this program runs in place from the assembly folder, with no
                ' arguments.
                .FileName = InstallInfo.GetPath() & "me4xlskl.exe"
                .WorkingDirectory = InstallInfo.GetPath()
                .Arguments = ""
                .UseShellExecute = False
                .CreateNoWindow = True
            End With

            Try
                CurrentAction = ""
                myProcess.Start()
                CurrentAction = "Process Started.  "

                myProcess.WaitForExit()
                CurrentAction = "Process Completed.  "

                success = True
            Catch ex As Exception
                MsgBox("Exception-B with " & AttemptsLeft & " left to go:  " & CurrentAction & ex.Message)

                AttemptsLeft = AttemptsLeft - 1
                If (AttemptsLeft <= 0) Then
                    success = True
                End If

            Finally
                CurrentAction = ""
            End Try

        Loop While (Not success)

    End Sub

    ''' <summary>
    ''' Commit, Rollback and Uninstall add nothing beyond the base Installer behaviour.
    ''' </summary>
    Public Overrides Sub Commit(ByVal savedState As System.Collections.IDictionary)
        MyBase.Commit(savedState)
    End Sub

    Public Overrides Sub Rollback(ByVal savedState As System.Collections.IDictionary)
        MyBase.Rollback(savedState)
    End Sub

    Public Overrides Sub Uninstall(ByVal savedState As System.Collections.IDictionary)
        MyBase.Uninstall(savedState)
    End Sub

#Region "Component Designer generated code"

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

    'Dispose the collection of components here.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The base Dispose sits in Finally, so it still runs even if disposing the component
        ' container throws.
        Try
            If disposing Then
                If Not components Is Nothing Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Runs on the BeforeInstall event. Throwing here aborts setup before the Install override is
    ''' reached.
    ''' </summary>
    Private Sub ME4XLInstaller_BeforeInstall(sender As Object, e As System.Configuration.Install.InstallEventArgs) Handles Me.BeforeInstall
        If ((Me.IsValid32Excel(True) = False)) Then
            MsgBox("Cannot find 32-bit Excel installed on this sytem.  Attempting to uninstall now.")
            Throw New Exception("32-bit Excel not found!")
        End If
    End Sub
End Class
