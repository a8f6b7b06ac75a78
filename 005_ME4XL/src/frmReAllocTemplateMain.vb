''' <summary>
''' The first dialog of the Resource Allocation Create Template: the Customer Lifetime Value one
''' (frmCLVTemplateMain, the assistant or the simple form) with its own captions and help topic.
''' </summary>
Public Class frmReAllocTemplateMain
    Inherits frmCLVTemplateMain

    Public Sub New()
        MyBase.New()
        Label4.Text = "Please select how you would like to create the Resource Allocation Template."
        Label1.Text = "Would you like to use the Interactive Assistant to create a resource allocation" & _
            " template?"
        HelpProvider4Me.SetHelpKeyword(Me, "ReAllocator/Create_Template.htm")
        Name = "frmReAllocTemplateMain"
        Text = "Create Resource Allocation Template"
    End Sub

End Class
