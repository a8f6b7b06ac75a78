''' <summary>
''' A setup dialog where the user picks which map to build: perceptual, preference or both. The map
''' choice sets the hint text and which preference types can be picked, and it drives whether the
''' Advanced panel is available. The Advanced button grows the form to show extra options and
''' shrinks it back. bAdvancedOpen, OriginalSize and AdvancedSize are shared by the toggle and by
''' the two helpers that collapse the panel. Load must run first, because the heights it records are
''' the ones the collapse steps restore.
''' </summary>
Public Class frmSetupPositioning

    Dim bAdvancedOpen As Boolean = False
    Dim OriginalSize As Integer
    Dim AdvancedSize As Integer

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Close()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        'This prevents some display problems when moving the dialog box
        Dim gp As System.Drawing.Drawing2D.GraphicsPath = New System.Drawing.Drawing2D.GraphicsPath()
        gp.Dispose()
    End Sub

    Private Sub frmSetupPositioning_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The file name is joined straight onto the returned path, so that path must already end
        ' with a separator.
        HelpProvider4Me.HelpNamespace = InstallInfo.GetPath(False) & "MExl.chm"

        OriginalSize = Me.Height
        ' The expanded height is the load-time height scaled by 1.216; for example, 400 gives
        ' CInt(486.4) = 486.
        AdvancedSize = CInt(OriginalSize * 1.216)

    End Sub

    ''' <summary>
    ''' Advanced stays available only while the ideal preference type is both checked and enabled.
    ''' In any other state the button is disabled and an open panel is collapsed, so the form is
    ''' never left expanded with no way to close it.
    ''' </summary>
    Private Sub SetAdvanced()
        If rbPrefTypeIdeal.Checked = True And rbPrefTypeIdeal.Enabled = True Then
            btnAdvanced.Enabled = True
        Else
            btnAdvanced.Enabled = False
            If bAdvancedOpen = True Then
                bAdvancedOpen = False
                btnAdvanced.Text = "Advanced >"
                Me.Height = OriginalSize
            End If
        End If
    End Sub


    Private Sub rbPrefMapIdeal_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbPrefMapIdeal.CheckedChanged
        Call SetAdvanced()
    End Sub

    Private Sub rbIdealPointOnly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbIdealPointOnly.CheckedChanged
        Call SetAdvanced()
    End Sub

    Private Sub rbMapPerceptual_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbMapPerceptual.CheckedChanged
        If rbMapPerceptual.Checked = True Then
            rbPerceptual.Checked = True
            lblNext.Text = "Next, you will be asked to select the Cell Range for Perceptual Data."
            ' With both preference types disabled, the SetAdvanced call below always turns
            ' Advanced off.
            rbPrefTypeIdeal.Enabled = False
            rbPrefTypeVector.Enabled = False
        End If
        Call SetAdvanced()
    End Sub

    Private Sub rbMapPreference_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbMapPreference.CheckedChanged
        If rbMapPreference.Checked = True Then
            rbIdealPointOnly.Checked = True
            lblNext.Text = "Next, you will be asked to select the Cell Range for Preference Data."
            ' Ideal is forced on and enabled here, so Advanced becomes available in this mode.
            rbPrefTypeIdeal.Enabled = True
            rbPrefTypeIdeal.Checked = True
            rbPrefTypeVector.Enabled = False
        End If
        Call SetAdvanced()
    End Sub

    Private Sub rbMapBoth_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbMapBoth.CheckedChanged
        If rbMapBoth.Checked = True Then
            ' This sync runs before the type buttons change. Setting rbPrefTypeVector.Checked
            ' below raises its CheckedChanged when the value flips, which calls PrefMapChanged
            ' again with the new selection.
            PrefMapChanged()
            lblNext.Text = "Next, you will be asked to select Cell Ranges for Perceptual Data, then for Preference Data."
            rbPrefTypeIdeal.Enabled = True
            rbPrefTypeVector.Enabled = True
            rbPrefTypeVector.Checked = True
        End If
        Call SetAdvanced()
    End Sub

    ''' <summary>
    ''' Copies the chosen preference type onto the matching rbPrefMap button, but only in Both mode.
    ''' It also collapses an open Advanced panel once ideal is no longer checked.
    ''' </summary>
    Private Sub PrefMapChanged()
        If rbMapBoth.Checked = True Then
            If rbPrefTypeIdeal.Checked = True Then
                rbPrefMapIdeal.Checked = True
            End If
            If rbPrefTypeVector.Checked = True Then
                rbPrefMapVector.Checked = True
            End If
        End If
        If bAdvancedOpen = True And rbPrefTypeIdeal.Checked = False Then
            bAdvancedOpen = False
            btnAdvanced.Text = "Advanced >"
            Me.Height = OriginalSize
        End If

    End Sub

    Private Sub rbPrefTypeIdeal_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbPrefTypeIdeal.CheckedChanged
        Call PrefMapChanged()
    End Sub

    Private Sub rbPrefTypeVector_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbPrefTypeVector.CheckedChanged
        Call PrefMapChanged()
    End Sub

    Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)
        ' Resyncs the map buttons and panel size each time the dialog is activated.
        Call PrefMapChanged()
    End Sub

    Private Sub btnAdvanced_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdvanced.Click
        ' Flips between the load-time and expanded heights and keeps the button caption matching
        ' the state.
        If bAdvancedOpen = True Then
            bAdvancedOpen = False
            btnAdvanced.Text = "Advanced >"
            Me.Height = OriginalSize
        Else
            bAdvancedOpen = True
            btnAdvanced.Text = "< Advanced"
            Me.Height = AdvancedSize
        End If
    End Sub

End Class
