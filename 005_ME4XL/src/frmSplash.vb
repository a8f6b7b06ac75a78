' Splash form that points its three link labels at fixed contact addresses and, on load, uses a
' per-user registry value to decide whether to close itself at once. UpdateDolphinInfo does the
' work: it makes sure the registry key exists, reads the AlertUser value, and closes the form with
' a DialogResult only when AutoClose is set, which happens only from Load. The Activate and Online
' buttons rerun it without AutoClose, so they reset the links but never dismiss the form.
Option Explicit On

Public Class frmSplash

    ''' <summary>
    ''' Caller-supplied license. Only the second constructor sets it, and btnActivate_Click calls
    ''' ActivateOnline on it.
    ''' </summary>
    Public m_license As Licensing

#Region " Windows Form Designer generated code "

    Public Sub New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#End Region


    Public Sub New(ByRef myLicense As Licensing)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        'show the program info
        m_license = myLicense

    End Sub

    ''' <summary>
    ''' A stored AlertUser of "noExpired" or "noTrial" closes the form only when AutoClose is True;
    ''' any other value, including the empty default, leaves it open.
    ''' </summary>
    Private Sub UpdateDolphinInfo(Optional ByVal AutoClose As Boolean = False)
        LinkEmail.Links(0).LinkData = "mailto:sales@vendors.example"
        linkCorporate.Links(0).LinkData = "mailto:sales@vendors.example"
        linkWebsite.Links(0).LinkData = "http://www.vendors.example/"

        System.Diagnostics.Trace.WriteLine("SP-UDI020:  " & AutoClose)
        System.Diagnostics.Trace.Flush()

        Dim sKey As String = Purchase.GetNetLicense()
        Dim sAlertUser As String = ""

        System.Diagnostics.Trace.WriteLine("    Attempting to open subkey")
        Dim l_subkey As Microsoft.Win32.RegistryKey = Nothing
        ' The key is opened read-only. If it is missing, it is created and then opened again, so
        ' GetValue below reads from a key that exists.
        l_subkey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\ValraRo\", False)
        If IsNothing(l_subkey) Then
            System.Diagnostics.Trace.WriteLine("   ... creating subkey")
            Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\ValraRo\")

            System.Diagnostics.Trace.WriteLine("   ... created subkey")
            l_subkey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\ValraRo\", False)
        End If
        System.Diagnostics.Trace.WriteLine("    Subkey ready")

        Try
            ' A missing value gives the empty default. Any exception is traced and leaves
            ' sAlertUser empty, so the form stays open.
            sAlertUser = CStr(l_subkey.GetValue("AlertUser", ""))
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.ToString)
            System.Diagnostics.Trace.WriteLine(ex.StackTrace)

        End Try


        If sAlertUser = "noExpired" And AutoClose Then
            ' nothing to do
            System.Diagnostics.Trace.WriteLine("SP-UDI0700:")
            System.Diagnostics.Trace.Flush()
            ' Cancel here and OK in the other branch let a ShowDialog caller tell the two stored
            ' states apart. Opacity 0 makes the window invisible as it closes.
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Opacity = 0
            Me.Close()
        ElseIf sAlertUser = "noTrial" And AutoClose Then
            'nothing to do
            System.Diagnostics.Trace.WriteLine("SP-UDI0800:")
            System.Diagnostics.Trace.Flush()
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Opacity = 0
            Me.Close()
        End If

    End Sub
    Private Sub frmSplash_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        UpdateDolphinInfo(True)
    End Sub

    Private Sub LinkEmail_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkEmail.LinkClicked
        Dim linkFromClick As String = CStr(e.Link.LinkData)
        ' Process.Start passes the link's mailto or web address to the shell, which opens it with
        ' the user's default handler.
        System.Diagnostics.Process.Start(linkFromClick)
    End Sub

    Private Sub HandleCheckbox()
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        HandleCheckbox()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        HandleCheckbox()
    End Sub

    Private Sub btnOnline_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOnline.Click
        UpdateDolphinInfo()
    End Sub

    Private Sub btnActivate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnActivate.Click
        ' The form stays open after activation, because the refresh below passes no AutoClose.
        m_license.ActivateOnline()

        ' at this point we can't decide what we're going to be doing
        UpdateDolphinInfo()

    End Sub

    Private Sub linkWebsite_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkWebsite.LinkClicked
        Dim linkFromClick As String = CStr(e.Link.LinkData)
        System.Diagnostics.Process.Start(linkFromClick)
    End Sub

    Private Sub linkCorporate_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkCorporate.LinkClicked
        Dim linkFromClick As String = CStr(e.Link.LinkData)
        System.Diagnostics.Process.Start(linkFromClick)
    End Sub

End Class
