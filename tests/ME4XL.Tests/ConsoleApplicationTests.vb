Imports System.ComponentModel

Public Class ConsoleApplicationTests

    ' 003 prints the machine's facts, then starts InstallSamples at the fixed Windows path the code
    ' names; on this machine that start ends there.
    <Fact>
    Public Sub PrintsMachineFactsThenStopsAtTheFixedInstallSamplesPath()
        Dim main = GetType(ConsoleApplication1.InstallInfo).Assembly.GetType("ConsoleApplication1.Module1").GetMethod("Main")
        Dim out As New StringWriter()
        Dim saved = Console.Out
        Console.SetOut(out)
        Try
            Dim ex = Assert.ThrowsAny(Of Exception)(Sub() main.Invoke(Nothing, Nothing))
            Assert.IsType(Of Win32Exception)(ex.InnerException)
        Finally
            Console.SetOut(saved)
        End Try
        Assert.Contains("# of processors = " & Environment.ProcessorCount, out.ToString())
        Assert.Contains("CLR version " & Environment.Version.ToString(), out.ToString())
    End Sub

End Class
