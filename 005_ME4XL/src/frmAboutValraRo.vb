' An About box whose two link labels open a web page and a new e-mail through the shell.
Option Strict On
Option Explicit On 

Imports System.Diagnostics.Process
Imports System.Drawing.Color
Public Class frmAboutValraRo

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The targets are set before the base OnLoad raises Load, so they are in place before the
    ''' links can be clicked.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        'The strings could be read from a resource file.
        LinkURL.Links.Item(0).LinkData = "http://www.vendor.example/"
        LinkEmail.Links.Item(0).LinkData = "mailto:info@vendor.example?subject=About ValraRo"
        MyBase.OnLoad(e)
    End Sub

    ''' <summary>
    ''' Start has no Try here, so an exception from it propagates out of this handler.
    ''' </summary>
    Private Sub LinkEmail_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkEmail.LinkClicked
        Dim linktarget As String = CStr(e.Link.LinkData)
        'Using System.Diagnostics.Process.Start, we pass the URI, or Email
        Start(linktarget)
    End Sub

    Private Sub LinkURL_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkURL.LinkClicked
        Dim linktarget As String = CStr(e.Link.LinkData)
        ' Any failure to start the browser is ignored, and the form stays open unchanged.
        Try
            Start(linktarget)
        Catch ex As Exception
        End Try
    End Sub
End Class
