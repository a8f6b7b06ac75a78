' Stand-in for the .NET Framework's InstallUtil.exe, which setup uses to run the installer classes
' (RunInstaller(True)) of an assembly. Mono's installutil rejects /Name=value options, leaves the
' installer's Context unset and runs Install again for /u, so this one does what the Framework's
' tool does for 001_InstallLibrary: every /Name=value goes into Context.Parameters, then
' Install and Commit (Rollback if Install throws), or Uninstall with /u.
'   installutil [/u] [/Name=value ...] Assembly.dll

Imports System.ComponentModel
Imports System.Configuration.Install
Imports System.Reflection

Module Main

    Function Main(ByVal args() As String) As Integer
        Dim uninstall As Boolean = False
        Dim parameters As New Dictionary(Of String, String)
        Dim assemblies As New List(Of String)

        For Each arg As String In args
            If arg.StartsWith("/") OrElse arg.StartsWith("-") Then
                Dim nameValue() As String = arg.Substring(1).Split(New Char() {"="c}, 2)
                If nameValue(0).ToLower() = "u" OrElse nameValue(0).ToLower() = "uninstall" Then
                    uninstall = True
                Else
                    parameters(nameValue(0)) = If(nameValue.Length > 1, nameValue(1), "true")
                End If
            Else
                assemblies.Add(arg)
            End If
        Next

        If assemblies.Count = 0 Then
            Console.WriteLine("Usage: installutil [/u] [/Name=value ...] Assembly.dll")
            Return 1
        End If

        For Each path As String In assemblies
            Dim asm As Assembly = Assembly.LoadFrom(IO.Path.GetFullPath(path))
            For Each t As Type In asm.GetTypes()
                Dim run As RunInstallerAttribute = CType(Attribute.GetCustomAttribute(t, GetType(RunInstallerAttribute)), RunInstallerAttribute)
                If Not GetType(Installer).IsAssignableFrom(t) OrElse run Is Nothing OrElse Not run.RunInstaller Then
                    Continue For
                End If

                Dim inst As Installer = CType(Activator.CreateInstance(t), Installer)
                inst.Context = New InstallContext()
                For Each p As KeyValuePair(Of String, String) In parameters
                    inst.Context.Parameters(p.Key) = p.Value
                Next
                Dim state As New Hashtable()

                If uninstall Then
                    Console.WriteLine("The uninstall is beginning: " & t.FullName & " in " & path)
                    inst.Uninstall(state)
                    Console.WriteLine("The uninstall has completed.")
                Else
                    Console.WriteLine("Running a transacted installation: " & t.FullName & " in " & path)
                    Try
                        inst.Install(state)
                    Catch ex As Exception
                        Console.WriteLine("An exception occurred during the Install phase: " & ex.Message)
                        Console.WriteLine("The Rollback phase is beginning.")
                        inst.Rollback(state)
                        Console.WriteLine("The Rollback phase completed.")
                        Return 1
                    End Try
                    Console.WriteLine("The Install phase completed successfully, and the Commit phase is beginning.")
                    inst.Commit(state)
                    Console.WriteLine("The Commit phase completed successfully.")
                    Console.WriteLine("The transacted install has completed.")
                End If
            Next
        Next
        Return 0
    End Function

End Module
