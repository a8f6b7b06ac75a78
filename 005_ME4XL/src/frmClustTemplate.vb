''' <summary>
''' Caps the subject, descriptor and discriminator counts at the host's sheet size before showing
''' the form, so xlApp must be set first.
''' </summary>
Public Class frmClustTemplate

    Public xlApp As Object

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)

        HelpProvider4Me.HelpNamespace = InstallInfo.GetPath(False) & "MExl.chm"

        Dim maxC, maxR As Integer
        ' With no workbook open the grid size is guessed from the version prefix; otherwise it is
        ' read from Rows and Columns.
        If IsNothing(xlApp.ActiveWorkbook) Then
            Dim strVer As String = xlApp.Version
            If strVer.Substring(0, 2) = "12" Then
                maxR = 1000000
                maxC = 1000
            Else
                maxR = 65500
                maxC = 250
            End If
        Else
            maxR = xlApp.Rows.Count
            maxC = xlApp.Columns.Count
        End If

        ' Four rows and two columns are held back, so 65500 rows allow 65496 subjects.
        Me.numSubjects.Maximum = maxR - 4
        Me.numDescriptors.Maximum = maxC - 2
        Me.numDiscriminators.Maximum = maxC - 2
        MyBase.OnLoad(e)

    End Sub

    Private Sub GroupBox1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox1.Enter

    End Sub
End Class
