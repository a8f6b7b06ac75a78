' Gathers the install-related constants and locates the license .ini files. Each .ini path is
' built by appending a fixed file name to GetPath, the folder of the executing assembly. SafeName
' is a separate helper that rewrites a string so it contains none of a fixed set of characters.
Option Strict On

Imports System.IO
Imports System.Reflection

Public Class InstallInfo

    Public Const regParent As String = "Software\ValraRo\"
    Public Const regCompany As String = "ValraRo"
    Public Const regSubkey As String = "ME Samples"
    Public Const cstrLicenseLocation As String = "LicenseLocation"

    Public Shared Function GetPwd() As String

        Return ("YOUR_LICENSE_PASSWORD")

    End Function

    Public Shared Function GetSharedPwd() As String

        Return ("YOUR_SHARED_LICENSE_PASSWORD")

    End Function

    Public Shared Function GetIni() As String

        Dim ini As String

        ini = GetPath() & "sample3p.ini"

        Trace.WriteLine("    Using " & ini & " for main license.")
        Trace.Flush()

        Return ini

    End Function

    ''' <summary>
    ''' Returns exactly what GetSharedIni returns and writes the same "single license" trace line.
    ''' </summary>
    Public Shared Function GetIni2() As String

        GetIni2 = GetSharedIni()

    End Function

    Public Shared Function GetNetIni() As String

        Dim ini As String

        ini = GetPath() & "sample3n.ini"

        Trace.WriteLine("    Using " & ini & " for net license.")
        Trace.Flush()

        Return ini

    End Function

    Public Shared Function GetSharedIni() As String

        Dim ini As String

        ini = GetPath() & "sample3s.ini"

        Trace.WriteLine("    Using " & ini & " for single license.")
        Trace.Flush()

        Return ini

    End Function

    Public Shared Function GetRegPath() As String

        Return regParent

    End Function

    ''' <summary>
    ''' Turns the assembly's CodeBase URI into a folder path that keeps its trailing separator, so
    ''' callers can append file names directly. When emitToLog is set, the raw value is logged
    ''' before the Nothing check.
    ''' </summary>
    Public Shared Function GetPath(Optional ByVal emitToLog As Boolean = False) As String

        Dim p As String
        Dim a As [Assembly] = Assembly.GetExecutingAssembly()

        p = a.CodeBase
        If emitToLog Then
            Trace.WriteLine("        Found home at [" & p & "]")
            Trace.Flush()
        End If
        If p Is Nothing Then
            Return "\Program Files\ValraRo\ME4XL\"
        End If

        Dim prefix As String = "file:///"
        Dim local As String

        If p.StartsWith(prefix) Then
            local = p.Remove(0, prefix.Length)
            ' On a system whose paths start at "/", that "/" is the URI's third slash: put it back.
            If System.IO.Path.DirectorySeparatorChar = "/"c Then local = "/" & local
        Else
            local = p
        End If

        Dim i, j, max As Integer

        ' The method cuts at whichever separator comes last, "\" or "/". For
        ' "C:/Apps/ME4XL/bin/ME4XL.dll", i = 0 and j = 18, so the result is "C:/Apps/ME4XL/bin/".
        ' If neither separator is present, max is 0 and an empty string is returned.
        i = local.LastIndexOf("\") + 1
        j = local.LastIndexOf("/") + 1

        max = Math.Max(i, j)

        local = local.Remove(max, local.Length - max)

        Return local

    End Function

    ''' <summary>
    ''' Maps the seven characters Excel rejects in worksheet names (: \ / ? * [ ]): brackets become
    ''' parentheses and the rest become hyphens. The length of the string is unchanged, and Nothing
    ''' is rejected with an exception.
    ''' </summary>
    Public Shared Function SafeName(ByVal name As String) As String

        If name Is Nothing Then
            Throw New ArgumentNullException("name")
        End If

        Dim safe As String

        safe = name

        safe = safe.Replace(":", "-")
        safe = safe.Replace("\", "-")
        safe = safe.Replace("/", "-")
        safe = safe.Replace("?", "-")
        safe = safe.Replace("*", "-")
        safe = safe.Replace("[", "(")
        safe = safe.Replace("]", ")")

        Return safe

    End Function

End Class
