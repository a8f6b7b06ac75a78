Imports System.Diagnostics

''' <summary>
''' Opens the tutorial PDFs that are installed beside the add-in (InstallInfo.GetPath) with the
''' desktop's PDF viewer.
''' </summary>
Public Class Tutorials

    Public Sub GettingStarted()
        ShowTutorial("GettingStarted.pdf")
    End Sub

    Public Sub ShowBass()
        ShowTutorial("BassTutorial.pdf")
    End Sub

    Public Sub ShowCLV()
        ShowTutorial("CLVTutorial.pdf")
    End Sub

    Public Sub ShowConjoint()
        ShowTutorial("ConjointTutorial.pdf")
    End Sub

    Public Sub ShowGE()
        ShowTutorial("GETutorial.pdf")
    End Sub

    Public Sub ShowMNL()
        ShowTutorial("MNLTutorial.pdf")
    End Sub

    Public Sub ShowPositioning()
        ShowTutorial("PositioningTutorial.pdf")
    End Sub

    Public Sub ShowPricing()
        ShowTutorial("PricingTutorial.pdf")
    End Sub

    Public Sub ShowRA()
        ShowTutorial("RATutorial.pdf")
    End Sub

    Public Sub ShowCluster()
        ShowTutorial("ClusterTutorial.pdf")
    End Sub

    ''' <summary>
    ''' The shell picks the viewer registered for PDF files; without one the user is told which file
    ''' to open.
    ''' </summary>
    Private Sub ShowTutorial(ByVal fileName As String)
        Dim path As String = InstallInfo.GetPath() & fileName
        Trace.WriteLine("    Opening tutorial " & path)
        Trace.Flush()
        Try
            Process.Start(path)
        Catch ex As Exception
            Trace.WriteLine("    Unable to open the tutorial: " & ex.Message)
            Trace.Flush()
            MsgBox("No viewer could open the tutorial " & path, MsgBoxStyle.Exclamation)
        End Try
    End Sub

End Class
