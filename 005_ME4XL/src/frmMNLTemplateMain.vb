''' <summary>
''' The first dialog of the Customer Choice Create Template: the Customer Lifetime Value one
''' (frmCLVTemplateMain, the assistant or the simple form) with its own captions and help topic.
''' </summary>
Public Class frmMNLTemplateMain
    Inherits frmCLVTemplateMain

    Public Sub New()
        MyBase.New()
        Label4.Text = "Please select how you would like to create the Customer Choice Template."
        Label1.Text = "Would you like to use the Interactive Assistant to create a customer choice " & _
            "template?"
        HelpProvider4Me.SetHelpKeyword(Me, "Multinomial_Logit_Analysis/Create_Multinomial_Logit_Analysis_Template.htm")
        Name = "frmMNLTemplateMain"
        Text = "Create Customer Choice Template"
    End Sub

End Class
