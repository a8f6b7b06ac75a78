''' <summary>
''' Keeps a comma-separated TutorialReminders list in the per-user registry to record which models'
''' tutorials have been shown, and opens the tutorial that matches sModel. Load records sModel with
''' a trailing asterisk through MarkTutorial. NeedsReminder returns False once the model appears in
''' the list or the list has become "all". sModel must be set before the form loads, because Load
''' and the button both read it.
''' </summary>
Public Class frmTutorial

    Public sModel As String

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

    ''' <summary>
    ''' Starred names skip the already-marked check, so every call with one appends a new entry. For
    ''' example, "bass*,ge*," plus "bass*" gives "bass*,ge*,bass*,". Splitting that on "*" gives
    ''' four pieces, which is more than three, so the stored value becomes "all".
    ''' </summary>
    Public Shared Sub MarkTutorial(ByVal model As String)

        Dim subkey As Microsoft.Win32.RegistryKey
        subkey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(ME4XL.InstallInfo.GetRegPath, True)

        ' Nothing is written when the key is absent. NeedsReminder creates the key on its first
        ' call.
        If IsNothing(subkey) Then
            Exit Sub
        End If

        Dim sReminders As String = subkey.GetValue("TutorialReminders", "")
        If IsNothing(sReminders) Then sReminders = ""

        ' already disabled
        If sReminders = "all" Then
            subkey.Close()
            Return
        End If

        ' already marked
        If sReminders.Contains(model) And model.IndexOf("*") < 0 Then
            subkey.Close()
            Return
        End If

        ' else
        sReminders = sReminders & model & ","

        'if we get to *all*, set it all
        If sReminders.Split("*".ToCharArray).Length > 3 Then
            subkey.SetValue("TutorialReminders", "all")
        Else
            subkey.SetValue("TutorialReminders", sReminders)
        End If
        subkey.Close()

    End Sub
    Public Shared Function NeedsReminder(ByVal model As String) As Boolean
        'get the list of reminders
        '   "all" if never show again

        Dim subkey As Microsoft.Win32.RegistryKey
        subkey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(ME4XL.InstallInfo.GetRegPath, False)

        ' A missing key means nothing has been marked yet. The key is created so that later
        ' MarkTutorial writes succeed, and a reminder is requested.
        If IsNothing(subkey) Then
            subkey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(ME4XL.InstallInfo.GetRegPath, Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree)
            subkey.Close()
            Return True
        End If

        Try
            Dim sReminders As String = subkey.GetValue("TutorialReminders", "")
            subkey.Close()
            If sReminders = "all" Then
                Return False
            ElseIf sReminders.Contains(model) Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.ToString)
            System.Diagnostics.Trace.WriteLine(ex.StackTrace)

            subkey.Close()
            Return True
        End Try

    End Function

    Private Sub frmTutorial_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MarkTutorial(sModel & "*")
    End Sub

    Private Sub btnTutorial_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTutorial.Click
        'show the program info
        Dim tut As Tutorials = New Tutorials
        ' For any value not listed below, the button does nothing.
        Select Case sModel
            Case "bass"
                tut.ShowBass()

            Case "clust"
                tut.ShowCluster()

            Case "clv"
                tut.ShowCLV()

            Case "conj"
                tut.ShowConjoint()

            Case "ge"
                tut.ShowGE()

            Case "mnl"
                tut.ShowMNL()

            Case "pos"
                tut.ShowPositioning()

            Case "ra"
                tut.ShowRA()

            Case "price"
                tut.ShowPricing()

        End Select
    End Sub

End Class
