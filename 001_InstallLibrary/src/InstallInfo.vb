''' <summary>
''' This class has static methods invoked by the SDK
''' </summary>
Public Class InstallInfo

    'For clarity, the hard coded constants have also been copied here.

    'What type of code needed for regkeys
    ' HKLM is preferred; however, will use HKCU if need to.
    Public Const regParent As String = "Software\ValraRo\"

    'To simulate writing to reg key for this folder, can also say
    ' Software\Microsoft\Windows\CurrentVersion\App_Paths
    ' and then install a shortcut to make life easy
    Public Const regCompany As String = "ValraRo"
    Public Const regSubkey As String = "ME Samples"
    Public Const cstrLicenseLocation As String = "LicenseLocation"

    Public Shared Function GetPwd() As String
        Return "<password>"
    End Function

    Public Shared Function GetSharedPwd() As String
        Return "<shared-password>"
    End Function

    ''' <summary>
    ''' Trace.Flush writes the line at once, so it is kept even if the setup process ends abruptly.
    ''' </summary>
    Public Shared Function GetIni() As String
        Dim path As String = InstallInfo.GetPath() & "sample3e.ini"
        Trace.WriteLine("    Using " & path & " for main license.")
        Trace.Flush()
        Return path
    End Function

    ''' <summary>
    ''' Returns the shared license file, so renaming that file changes both results.
    ''' </summary>
    Public Shared Function GetIni2() As String
        Return InstallInfo.GetSharedIni()
    End Function

    Public Shared Function GetNetIni() As String
        Dim path As String = InstallInfo.GetPath() & "sample3n.ini"
        Trace.WriteLine("    Using " & path & " for net license.")
        Trace.Flush()
        Return path
    End Function

    Public Shared Function GetSharedIni() As String
        Dim path As String = InstallInfo.GetPath() & "sample3s.ini"
        Trace.WriteLine("    Using " & path & " for single license.")
        Trace.Flush()
        Return path
    End Function

    Public Shared Function GetRegPath() As String
        Return regParent
    End Function

    ''' <summary>
    ''' Returns path for root of specific installed object tree.  ".bat/.ini/etc."
    '''   For ME4XL we need one code - ME4XLMAIN or something
    '''   (makes lookups difficult - but that is ok)
    ''' </summary>
    Public Shared Function GetPath(Optional ByVal emitToLog As Boolean = False) As String
        Dim AssemblyPath As String
        Dim searchFor As Integer
        Dim secondChoice As Integer
        Dim best As Integer

        ' Find where this thing is installed
        Dim sampleAssembly As System.Reflection.Assembly

        ' ME4XL:  Want this to be a constant, so makes lookups difficult.  But that is ok.
        sampleAssembly = System.Reflection.Assembly.GetExecutingAssembly()

        ' The strings are prefaced by "file:///", then dir `names separated by "/". 
        AssemblyPath = sampleAssembly.CodeBase

        ' Some extra help logging
        If emitToLog Then
            Trace.WriteLine("        Found home at [" & AssemblyPath & "]")
            Trace.Flush()
        End If

        If AssemblyPath Is Nothing Then
            ' This fallback has no drive letter, so it resolves against the current drive.
            Return "\Program Files\ValraRo\ME4XL\" ' catch(?)

        ElseIf AssemblyPath.StartsWith("file:///") Then
            ' CodeBase uses forward slashes. These are kept, and the Windows file APIs accept them
            ' mixed with backslashes.
            ' On Unix the path itself starts with the third "/", which stays.
            AssemblyPath = AssemblyPath.Remove(0, If(IO.Path.DirectorySeparatorChar = "/"c, 7, 8))
        End If

        ' Now back up to previous folder
        searchFor = AssemblyPath.LastIndexOf("\") + 1
        secondChoice = AssemblyPath.LastIndexOf("/") + 1
        ' Either separator may be last. If neither occurs, best is 0 and the result is an empty
        ' string.
        best = Math.Max(searchFor, secondChoice)

        AssemblyPath = AssemblyPath.Remove(best, AssemblyPath.Length - best)

        ' ME4XL: Files with a path.
        Return AssemblyPath

    End Function

    ''' <summary>
    ''' ValraRo objects have names like ME4XLMAIN, DMMAIN, DPLMAIN.  However, occasionally they
    '''   may have sub-names, like DMMAIN/DMTree.
    ''' </summary>
    ''' <param name="name">Name possibly containing special characters legal in DPL objects</param>
    ''' <returns>String which may contain additional dashes, but enough to make a path.</returns>
    ''' <remarks>This logic must be identical wherever used.</remarks>
    Public Shared Function SafeName(ByVal name As String) As String
        ' An empty string is allowed and comes back empty.
        If name Is Nothing Then
            Throw New ArgumentNullException("name")
        End If

        Dim os As String
        os = name
        ' Each replacement swaps one character for one, so the length never changes. For example,
        ' "DMMAIN/DMTree" gives "DMMAIN-DMTree", and "A[1]" gives "A(1)".
        os = os.Replace(":", "-")
        os = os.Replace("\", "-")
        os = os.Replace("/", "-")
        os = os.Replace("?", "-")
        os = os.Replace("*", "-")
        os = os.Replace("[", "(")
        os = os.Replace("]", ")")

        Return os

    End Function

End Class
