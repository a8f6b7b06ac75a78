''' <summary>
''' The first dialog of the GE Portfolio Matrix Create Template: the Customer Lifetime Value one
''' (frmCLVTemplateMain, the assistant or the simple form) with its own captions and help topic.
''' </summary>
Public Class frmGESetupTemplate
    Inherits frmCLVTemplateMain

    Public Sub New()
        MyBase.New()
        Label4.Text = "Please select how you would like to create the GE Portfolio Matrix Template."
        Label1.Text = "Would you like to use the Interactive Assistant to create a GE portfolio matrix " & _
            "template?"
        HelpProvider4Me.SetHelpKeyword(Me, "GE\Create_Template\Creating_Templates.htm")
        Name = "frmGESetupTemplate"
        Text = "Create GE Template"
    End Sub

End Class
