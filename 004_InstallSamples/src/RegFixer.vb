' Shared helpers read and rewrite the add-in's registry settings in both the machine-wide and
' current-user hives. The LoadBehavior methods write 3 or 0 only where the value already exists
' under LoadBLoc, and FixResiliency deletes Resiliency subtrees under two version paths. Each
' registry step runs in its own Try that discards exceptions, so a missing key or denied access in
' one hive never stops the other from being processed, and callers get no error report.
Option Explicit On

Public Class RegFixer
    ''' <summary>
    ''' Key path, relative to each hive root, shared by the three LoadBehavior methods.
    ''' </summary>
    Private Const LoadBLoc As String = "SOFTWARE\Microsoft\Office\Excel\AddIns\ME4XL.Connect"
    ''' <summary>
    ''' Version-specific paths whose Resiliency subkey FixResiliency removes.
    ''' </summary>
    Private Const Resi11Loc As String = "SOFTWARE\Microsoft\Office\11.0\Excel"
    Private Const Resi12Loc As String = "SOFTWARE\Microsoft\Office\12.0\Excel"


    ''' <summary>
    ''' Sets LoadBehavior to 3 in HKLM, then HKCU, only where the value already exists, so no value
    ''' is created. If the key is absent, OpenSubKey returns Nothing, GetValue throws, and the catch
    ''' moves on to the next hive.
    ''' </summary>
    Public Shared Sub FixLoadBehavior()
        Dim regCheck As Object
        Dim regProbe As Microsoft.Win32.RegistryKey

        Try
            regProbe = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(LoadBLoc, True)
            regCheck = regProbe.GetValue("LoadBehavior")

            If regCheck IsNot Nothing Then
                regProbe.SetValue("LoadBehavior", 3)
            End If
            regProbe.Close()
        Catch ex As Exception

        End Try

        Try
            regProbe = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(LoadBLoc, True)
            regCheck = regProbe.GetValue("LoadBehavior")

            If regCheck IsNot Nothing Then
                regProbe.SetValue("LoadBehavior", 3)
            End If
            regProbe.Close()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' HKLM wins whenever its key opens, even if the value is missing (then -1), and HKCU is read
    ''' only when the HKLM attempt throws. Example: HKLM key absent and HKCU value 0 gives 0, and
    ''' neither readable gives -1.
    ''' </summary>
    Public Shared Function GetLoadBehavior() As Integer
        'Get the overall load behavior

        Dim regCheck As Object
        Dim regProbe As Microsoft.Win32.RegistryKey
        Dim retVal As Integer = -1

        Try
            regProbe = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(LoadBLoc, True)
            regCheck = regProbe.GetValue("LoadBehavior")

            If regCheck IsNot Nothing Then
                ' If CInt throws on a non-numeric value, retVal stays -1 and control falls through
                ' to HKCU.
                retVal = CInt(regProbe.GetValue("LoadBehavior"))
            End If
            regProbe.Close()
            Return retVal
        Catch ex As Exception

        End Try

        Try
            regProbe = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(LoadBLoc, True)
            regCheck = regProbe.GetValue("LoadBehavior")

            If regCheck IsNot Nothing Then
                retVal = CInt(regProbe.GetValue("LoadBehavior"))
            End If
            regProbe.Close()
        Catch ex As Exception

        End Try

        Return retVal
    End Function

    ''' <summary>
    ''' Same pattern as FixLoadBehavior, but it writes 0 and again touches only existing values.
    ''' </summary>
    Public Shared Sub BreakLoadBehavior()
        'Solid way to ensure no Load
        Dim regCheck As Object
        Dim regProbe As Microsoft.Win32.RegistryKey

        Try
            regProbe = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(LoadBLoc, True)
            regCheck = regProbe.GetValue("LoadBehavior")

            If regCheck IsNot Nothing Then
                regProbe.SetValue("LoadBehavior", 0)
            End If
            regProbe.Close()
        Catch ex As Exception

        End Try

        Try
            regProbe = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(LoadBLoc, True)
            regCheck = regProbe.GetValue("LoadBehavior")

            If regCheck IsNot Nothing Then
                regProbe.SetValue("LoadBehavior", 0)
            End If
            regProbe.Close()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Makes four independent attempts, one per version path and hive. DeleteSubKeyTree throws when
    ''' Resiliency is absent, and that exception is ignored.
    ''' </summary>
    Public Shared Sub FixResiliency()
        Dim regProbe As Microsoft.Win32.RegistryKey = Nothing

        'Always check HKLM and HKCU
        Try
            regProbe = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(Resi11Loc, True)
            regProbe.DeleteSubKeyTree("Resiliency")
        Catch ex As Exception

        Finally
            ' The Nothing check covers OpenSubKey returning Nothing for a missing key.
            If regProbe IsNot Nothing Then regProbe.Close()
        End Try

        Try
            regProbe = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(Resi11Loc, True)
            regProbe.DeleteSubKeyTree("Resiliency")
        Catch ex As Exception

        Finally
            If regProbe IsNot Nothing Then regProbe.Close()
        End Try

        Try
            regProbe = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(Resi12Loc, True)
            regProbe.DeleteSubKeyTree("Resiliency")
        Catch ex As Exception

        Finally
            If regProbe IsNot Nothing Then regProbe.Close()
        End Try

        Try
            regProbe = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(Resi12Loc, True)
            regProbe.DeleteSubKeyTree("Resiliency")
        Catch ex As Exception

        Finally
            If regProbe IsNot Nothing Then regProbe.Close()
        End Try
    End Sub

End Class
