Option Strict On
Option Explicit On 

Partial Class frmAboutValraRo
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code"

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'This call is required by the Windows Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAboutValraRo))
        Me.btnOK = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.LinkEmail = New System.Windows.Forms.LinkLabel()
        Me.LinkURL = New System.Windows.Forms.LinkLabel()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(344, 376)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "&OK"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(408, 48)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "ValraRo®, Inc. (makers of Marketing Engineering software) is a State College, " & _
        "PA based company specializing in providing software and consulting to support mar" & _
        "keting decisions."
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(408, 48)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Our concepts, software, and processes help you to improve the efficiency and effec" & _
        "tiveness of your marketing decisions, and increase the ROI of your marketing inve" & _
        "stments."
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 104)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(408, 32)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Among our offerings is the re-engineered Marketing Engineering Software Suite whi" & _
        "ch you are currently using."
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 136)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(248, 16)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "For further information, please visit our website"
        '
        'LinkEmail
        '
        Me.LinkEmail.LinkArea = New System.Windows.Forms.LinkArea(15, 30)
        Me.LinkEmail.Location = New System.Drawing.Point(8, 168)
        Me.LinkEmail.Name = "LinkEmail"
        Me.LinkEmail.Size = New System.Drawing.Size(320, 16)
        Me.LinkEmail.TabIndex = 13
        Me.LinkEmail.TabStop = True
        Me.LinkEmail.Text = "or email us at info@vendor.example"
        Me.LinkEmail.UseCompatibleTextRendering = True
        '
        'LinkURL
        '
        Me.LinkURL.Location = New System.Drawing.Point(8, 152)
        Me.LinkURL.Name = "LinkURL"
        Me.LinkURL.Size = New System.Drawing.Size(240, 16)
        Me.LinkURL.TabIndex = 12
        Me.LinkURL.TabStop = True
        Me.LinkURL.Text = "http://www.vendor.example/"
        '
        'frmAboutValraRo
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(424, 405)
        Me.Controls.Add(Me.LinkEmail)
        Me.Controls.Add(Me.LinkURL)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAboutValraRo"
        Me.Text = "About ValraRo"
        Me.ResumeLayout(False)

    End Sub

#End Region

#Region "Windows Form Designer Generated Variables"

    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents LinkEmail As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkURL As System.Windows.Forms.LinkLabel
#End Region

End Class
