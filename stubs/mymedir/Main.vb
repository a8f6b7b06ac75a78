' Stand-in for the maker's self-extracting samples archive (mymedir.exe), which the installers copy
' into the chosen folder and run with /Y to unpack the sample data files there. The archive isn't in
' the repository, so this one unpacks nothing: it says so and ends with success.

Module Main

    Function Main(ByVal args() As String) As Integer
        Console.WriteLine("mymedir.exe " & String.Join(" ", args) & ": stand-in for the samples archive, which isn't in this repository; no sample files were unpacked into " & Environment.CurrentDirectory & ".")
        Return 0
    End Function

End Module
