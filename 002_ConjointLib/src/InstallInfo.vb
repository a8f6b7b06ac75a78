Imports System.IO
Imports System.Reflection

''' <summary>
''' Finds the folder of the running assembly, where the help file is installed.
''' </summary>
Public Class InstallInfo

    ''' <summary>
    ''' The folder ends with a separator, so a file name is appended directly.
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
            ' Where paths start at the root ("/work/..."), the third slash belongs to the path.
            If Path.DirectorySeparatorChar = "/"c Then
                local = "/" & local
            End If
        Else
            local = p
        End If

        Dim i, j, max As Integer

        ' Adding 1 keeps the separator itself. Whichever separator comes last wins.
        i = local.LastIndexOf("\") + 1
        j = local.LastIndexOf("/") + 1

        max = Math.Max(i, j)

        local = local.Remove(max, local.Length - max)

        Return local

    End Function

End Class
