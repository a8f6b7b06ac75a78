Imports System.Windows.Forms

Public Class TutorialTests

    ' Each tutorial button opens its PDF from the add-in's folder; with no PDF viewer on this
    ' machine the message names the file it tried to open.
    <Fact>
    Public Sub EachTutorialButtonOpensItsPdf()
        Dim buttons As New Dictionary(Of String, String) From {
            {"gettingStartedCommandBarButton_Click", "GettingStarted.pdf"}, {"BassTutorialCommandBarButton_Click", "BassTutorial.pdf"},
            {"CLVTutorialCommandBarButton_Click", "CLVTutorial.pdf"}, {"conjTutorialCommandBarButton_Click", "ConjointTutorial.pdf"},
            {"GETutorialCommandBarButton_Click", "GETutorial.pdf"}, {"posTutorialCommandBarButton_Click", "PositioningTutorial.pdf"},
            {"priceTutorialCommandBarButton_Click", "PricingTutorial.pdf"}, {"RATutorialCommandBarButton_Click", "RATutorial.pdf"},
            {"clustTutorialCommandBarButton_Click", "ClusterTutorial.pdf"}, {"MNLTutorialCommandBarButton_Click", "MNLTutorial.pdf"}}
        Using ui As New UiDriver()
            Dim host As New AddInHost(ui)
            For Each b In buttons
                ui.AnswerMessage()
                host.Click(b.Key)
                Dim path = ME4XL.InstallInfo.GetPath() & b.Value
                Assert.True(File.Exists(path), path)
                Assert.Contains(path, ui.Messages.Last())
            Next
        End Using
    End Sub

    ' Before an analysis the reminder offers the tutorial; choosing it opens that tutorial in place
    ' of the job (here Positioning, whose key "pos" the reminder once left unmatched).
    <Fact>
    Public Sub TheReminderOpensTheTutorialInPlaceOfTheJob()
        Using ui As New UiDriver()
            Dim host As New AddInHost(ui)
            AddInHost.TutorialReminders(Nothing)
            Try
                Dim books = host.App.Workbooks.Count
                ui.Answer(Of ME4XL.frmTutorial)(Sub(f) UiDriver.Find(Of Button)(f, "btnTutorial").PerformClick())
                ui.AnswerMessage()
                host.Click("posTmplCommandBarButton_Click")
                Assert.Equal(0, ui.Pending)
                Assert.Contains(ME4XL.InstallInfo.GetPath() & "PositioningTutorial.pdf", ui.Messages.Last())
                Assert.Equal(books, host.App.Workbooks.Count)
            Finally
                AddInHost.TutorialReminders("all")
            End Try
        End Using
    End Sub

    ' Help shows MExl.chm from the add-in's folder (Mono's Help.ShowHelp has no viewer and returns).
    <Fact>
    Public Sub HelpShowsTheHelpFileFromTheAddInFolder()
        Using ui As New UiDriver()
            Dim host As New AddInHost(ui)
            host.Click("dolphinHelpCommandBarButton_Click")
            Dim helpFile = GetType(ME4XL.Connect).GetField("helpFile", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(host.Connect)
            Assert.Equal(ME4XL.InstallInfo.GetPath() & "MExl.chm", helpFile)
        End Using
    End Sub

    <Fact>
    Public Sub AboutValraRoOpensAndCloses()
        Using ui As New UiDriver()
            Dim host As New AddInHost(ui)
            Dim shown As Boolean
            ui.Answer(Of ME4XL.frmAboutValraRo)(Sub(f)
                                                     shown = True
                                                     f.Close()
                                                 End Sub)
            host.Click("valraRoAboutButton_Click")
            Assert.True(shown)
        End Using
    End Sub

End Class
