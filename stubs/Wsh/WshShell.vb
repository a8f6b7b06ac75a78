' Stand-in for the Windows Script Host's COM library (IWshRuntimeLibrary), with only what
' 004_InstallSamples calls: WshShellClass.CreateShortcut and a shortcut's TargetPath, IconLocation
' and Save. A real shortcut (.lnk) is a binary shell link; this one is a small text file at the
' path asked for, holding the target and the icon.

Imports System.IO

Namespace IWshRuntimeLibrary

    Public Interface WshShell
        Function CreateShortcut(ByVal PathLink As String) As Object
    End Interface

    Public Class WshShellClass
        Implements WshShell

        ''' <summary>
        ''' Like the real call, nothing is written until the shortcut's Save.
        ''' </summary>
        Public Function CreateShortcut(ByVal PathLink As String) As Object Implements WshShell.CreateShortcut
            Return New WshShortcut(PathLink)
        End Function
    End Class

    Public Class WshShortcut
        Private ReadOnly m_fullName As String

        Public Property TargetPath As String = ""
        Public Property IconLocation As String = ""

        Friend Sub New(ByVal fullName As String)
            m_fullName = fullName
        End Sub

        Public Sub Save()
            Dim text As String = "TargetPath=" & TargetPath & Environment.NewLine
            If IconLocation <> "" Then
                text &= "IconLocation=" & IconLocation & Environment.NewLine
            End If
            File.WriteAllText(m_fullName, text)
        End Sub
    End Class

End Namespace
