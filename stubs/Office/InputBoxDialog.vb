' Stand-in for the spreadsheet host's object model: the small dialog behind Application.InputBox.
' Tests find it as the open Form named "RangeInputDialog" with TextBox "txtAddress" and Buttons
' "btnOK" / "btnCancel" (an invalid address shows a message in Label "lblError" and keeps it open).
Imports System.Drawing
Imports System.Windows.Forms

Namespace Microsoft.Office.Interop.Excel

    Friend Class RangeInputDialog
        Inherits Form

        Private ReadOnly _app As Application
        Private ReadOnly _isRange As Boolean
        Private ReadOnly lblPrompt As New System.Windows.Forms.Label()
        Private ReadOnly lblError As New System.Windows.Forms.Label()
        Private ReadOnly txtAddress As New System.Windows.Forms.TextBox()
        Private ReadOnly btnOK As New System.Windows.Forms.Button()
        Private ReadOnly btnCancel As New System.Windows.Forms.Button()

        Friend Result As Range
        Friend Text1 As String = ""

        Friend Sub New(app As Application, prompt As String, title As String, def As String, isRange As Boolean)
            _app = app : _isRange = isRange
            Name = "RangeInputDialog"
            Text = title
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False : MinimizeBox = False
            StartPosition = FormStartPosition.CenterScreen
            ClientSize = New Size(380, 190)
            lblPrompt.Name = "lblPrompt" : lblPrompt.Text = If(prompt, "")
            lblPrompt.SetBounds(10, 10, 360, 90)
            txtAddress.Name = "txtAddress" : txtAddress.Text = def
            txtAddress.SetBounds(10, 105, 360, 22)
            lblError.Name = "lblError" : lblError.ForeColor = Color.DarkRed
            lblError.SetBounds(10, 130, 360, 18)
            btnOK.Name = "btnOK" : btnOK.Text = "OK"
            btnOK.SetBounds(210, 155, 75, 25)
            btnCancel.Name = "btnCancel" : btnCancel.Text = "Cancel"
            btnCancel.SetBounds(295, 155, 75, 25)
            btnCancel.DialogResult = DialogResult.Cancel
            AddHandler btnOK.Click, AddressOf OkClick
            Controls.AddRange(New Control() {lblPrompt, txtAddress, lblError, btnOK, btnCancel})
            AcceptButton = btnOK
            CancelButton = btnCancel
        End Sub

        Private Sub OkClick(sender As Object, e As EventArgs)
            Text1 = txtAddress.Text
            ' Only range requests are checked; any other Type accepts the text as typed, whereas
            ' the host's InputBox rejects non-numeric text when Type asks for a number.
            If _isRange Then
                Result = _app.ResolveAddress(txtAddress.Text)
                If Result Is Nothing Then
                    lblError.Text = "The reference that you typed is not valid."
                    Return
                End If
            End If
            DialogResult = DialogResult.OK
            Close()
        End Sub
    End Class

End Namespace
